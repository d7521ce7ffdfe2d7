<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010501" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010501</title>
    <script type="text/javascript">
        function upFile() {
            var r = window.showModalDialog ? window.showModalDialog('UploadFile.aspx?tablename=crmdmsfile&sessionid=' + document.getElementById('GUIDTxt').value, '', 'dialogWidth:420px;dialogHeight:200px') : null;
            if (r) { document.forms[0].submit(); }
        }
        function delAttatch(filename, bodyno, obj) {
            PageMethods.delAttach(document.getElementById('GUIDTxt').value, filename, String(bodyno), function () { var tr = obj.parentNode; tr.parentNode.removeChild(tr); });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <belneren:iBatchToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
        <tr><td>客戶級別</td><td><belneren:iDropDownList ID="crlevel" runat="server" /></td>
            <td>代碼類別</td><td><belneren:iDropDownList ID="codesx" runat="server" /></td></tr>
        <tr><td>區域</td><td colspan="3"><belneren:iCheckBoxList ID="codeAR" runat="server" DataTextField="othername" DataValueField="code" RepeatColumns="6" /></td></tr>
        <tr><td>簡稱</td><td><belneren:iTextBox ID="shortname" runat="server" /></td>
            <td>E-Mail</td><td><belneren:iTextBox ID="email" runat="server" /></td></tr>
        <tr><td>郵遞區號</td><td colspan="3"><belneren:iTextBox ID="begpostid" runat="server" /></td></tr>
    </table>
    <belneren:iLabel ID="MessageLBL" runat="server" />
    <table>
        <tr><td>回復Mail</td><td><belneren:iTextBox ID="mail" runat="server" Width="300px" /></td>
            <td>寄件人</td><td><belneren:iTextBox ID="mailuname" runat="server" /></td></tr>
        <tr><td>收件人</td><td colspan="3"><belneren:iTextBox ID="mailto" runat="server" TextMode="MultiLine" Rows="3" Width="600px" /></td></tr>
        <tr><td>主旨</td><td colspan="3"><belneren:iTextBox ID="mailtitle" runat="server" Width="600px" /></td></tr>
        <tr><td>內容</td><td colspan="3"><belneren:iTextBox ID="mailmemo" runat="server" TextMode="MultiLine" Rows="10" Width="600px" /></td></tr>
        <tr><td><a href="javascript:upFile()">附件</a></td><td colspan="3"><table id="AttachTB" runat="server"></table></td></tr>
    </table>
    <div style="display:none"><belneren:iTextBox ID="GUIDTxt" runat="server" /></div>
    </form>
</body>
</html>
