<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303Reader" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303Reader</title>
    <script type="text/javascript">
        function downFile(sessionid, bodyno) { window.open('DownFile.aspx?sessionid=' + encodeURIComponent(sessionid) + '&bodyno=' + bodyno); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <table>
        <tr><td>主旨</td><td><belneren:iTextBox ID="Title" runat="server" ReadOnly="true" Width="500px" /></td></tr>
        <tr><td>時間</td><td><belneren:iTextBox ID="ddatetime" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><belneren:iLabel ID="SendUserLBL" runat="server" /></td><td><belneren:iTextBox ID="uname" runat="server" ReadOnly="true" Width="500px" /></td></tr>
        <tr><td>內容</td><td><belneren:iTextBox ID="Memo" runat="server" TextMode="MultiLine" Rows="10" ReadOnly="true" Width="500px" /></td></tr>
        <tr><td>附件</td><td><asp:Label ID="ListAttatch" runat="server" /></td></tr>
    </table>
    <asp:Button ID="SJBtn" runat="server" Text="商機" OnClick="SJBtn_Click" />
    <asp:Button ID="KFBtn" runat="server" Text="客服" OnClick="KFBtn_Click" />
    <asp:Button ID="KSBtn" runat="server" Text="客訴" OnClick="KSBtn_Click" />
    </form>
</body>
</html>
