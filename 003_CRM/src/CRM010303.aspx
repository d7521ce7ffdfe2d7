<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303</title>
    <script type="text/javascript">
        function showBox(url) { document.getElementById('mailbox').src = url; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <div>
        <a href="javascript:showBox('CRM010303In.aspx')">收件匣</a> |
        <a href="javascript:showBox('CRM010303Sent.aspx')">寄件備份</a> |
        <a href="javascript:showBox('CRM010303New.aspx')">寫郵件</a> |
        <a href="javascript:showBox('CRM010303Adr.aspx')">通訊錄</a> |
        <a href="javascript:showBox('CRM010303Set.aspx')">郵件設定</a>
    </div>
    <iframe id="mailbox" src="CRM010303In.aspx" style="width:100%;height:560px;border:0"></iframe>
    </form>
</body>
</html>
