<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303New" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303New</title>
    <script type="text/javascript">
        function upFile() {
            var r = window.showModalDialog ? window.showModalDialog('UploadFile.aspx?tablename=crmmailsfile&sessionid=' + document.getElementById('GUIDTxt').value, '', 'dialogWidth:420px;dialogHeight:200px') : null;
            if (r) { document.forms[0].submit(); }
        }
        function delAttach(sessionid, bodyno, obj) {
            PageMethods.delAttach(sessionid, '', String(bodyno), function () { var tr = obj.parentNode; tr.parentNode.removeChild(tr); });
        }
        function delAttatch(filename, bodyno, obj) { delAttach(document.getElementById('GUIDTxt').value, bodyno, obj); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <table>
        <tr><td>郵件類別</td><td><belneren:iDropDownList ID="MailType" runat="server">
            <asp:ListItem Value="01" Text="內部郵件" /><asp:ListItem Value="02" Text="外部郵件" />
        </belneren:iDropDownList> <belneren:iCheckBox ID="isSave" runat="server" Text="保存寄件備份" /></td></tr>
        <tr><td>收件人</td><td><belneren:iCheckBoxList ID="rcuserid" runat="server" DataTextField="uname" DataValueField="userid" RepeatColumns="6" /></td></tr>
        <tr><td>外部收件人</td><td><belneren:iTextBox ID="rcusertext" runat="server" Width="500px" /></td></tr>
        <tr><td>主旨</td><td><belneren:iTextBox ID="title" runat="server" Width="500px" /></td></tr>
        <tr><td>內容</td><td><belneren:iTextBox ID="memo" runat="server" TextMode="MultiLine" Rows="10" Width="500px" /></td></tr>
        <tr><td><a href="javascript:upFile()">附件</a></td><td><table id="AttachTB" runat="server"></table></td></tr>
    </table>
    <div style="display:none"><belneren:iTextBox ID="GUIDTxt" runat="server" /><belneren:iTextBox ID="old_GUIDTxt" runat="server" /></div>
    <asp:Button ID="SendBtn" runat="server" Text="發送" OnClick="SendBtn_Click" />
    </form>
</body>
</html>
