<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010106f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010106f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <tr><td class="title">compid</td><td><belneren:iTextBox ID="compid" runat="server" /></td></tr>
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">pagesize</td><td><belneren:iTextBox ID="pagesize" runat="server" /></td></tr>
            <tr><td class="title">rownum</td><td><belneren:iTextBoxNumeric ID="rownum" runat="server" /></td></tr>
            <tr><td class="title">prfont</td><td><belneren:iTextBox ID="prfont" runat="server" /></td></tr>
            <tr><td class="title">bodysize</td><td><belneren:iTextBoxNumeric ID="bodysize" runat="server" /></td></tr>
            <tr><td class="title">headbr</td><td><belneren:iTextBoxNumeric ID="headbr" runat="server" /></td></tr>
            <tr><td class="title">headbrsize</td><td><belneren:iTextBoxNumeric ID="headbrsize" runat="server" /></td></tr>
            <tr><td class="title">predetailbr</td><td><belneren:iTextBoxNumeric ID="predetailbr" runat="server" /></td></tr>
            <tr><td class="title">predetailbrsize</td><td><belneren:iTextBoxNumeric ID="predetailbrsize" runat="server" /></td></tr>
            <tr><td class="title">tailbr</td><td><belneren:iTextBoxNumeric ID="tailbr" runat="server" /></td></tr>
            <tr><td class="title">tailbrsize</td><td><belneren:iTextBoxNumeric ID="tailbrsize" runat="server" /></td></tr>
            <tr><td class="title">pagejumpbr</td><td><belneren:iTextBoxNumeric ID="pagejumpbr" runat="server" /></td></tr>
            <tr><td class="title">pagejumpbrsize</td><td><belneren:iTextBoxNumeric ID="pagejumpbrsize" runat="server" /></td></tr>
            <tr><td class="title">bodypostbr</td><td><belneren:iTextBoxNumeric ID="bodypostbr" runat="server" /></td></tr>
            <tr><td class="title">bodypostbrsize</td><td><belneren:iTextBoxNumeric ID="bodypostbrsize" runat="server" /></td></tr>
            <tr><td class="title">memo1</td><td><belneren:iTextBox ID="memo1" runat="server" /></td></tr>
            <tr><td class="title">memo2</td><td><belneren:iTextBox ID="memo2" runat="server" /></td></tr>
            <tr><td class="title">memo3</td><td><belneren:iTextBox ID="memo3" runat="server" /></td></tr>
            <tr><td class="title">memo4</td><td><belneren:iTextBox ID="memo4" runat="server" /></td></tr>
            <tr><td class="title">memo5</td><td><belneren:iTextBox ID="memo5" runat="server" /></td></tr>
            <tr><td class="title">memo6</td><td><belneren:iTextBox ID="memo6" runat="server" /></td></tr>
            <tr><td class="title">memo7</td><td><belneren:iTextBox ID="memo7" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
