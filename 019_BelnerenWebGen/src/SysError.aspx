<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SysError.aspx.vb" Inherits="Belneren.Web.Gen.SysError" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系統錯誤記錄</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        function OpenWindow(url) { window.open(url, 'SysErrorDetail', 'width=800,height=600,resizable=yes,scrollbars=yes'); }
    </script>
</head>
<body>
    <form id="generate_batch" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <belneren:iDataGrid ID="IDataGrid1" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="pgid" value="<%# Eval("filename") %>" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataTextField="filename" HeaderText="檔案" />
                <belneren:iBoundColumn DataTextField="ddate" HeaderText="時間" />
            </Columns>
        </belneren:iDataGrid>
        <asp:Button ID="DelBtn" runat="server" Text="刪除" />
    </form>
</body>
</html>
