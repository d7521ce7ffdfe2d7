<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Right.POP010101f" %>
<%@ Register TagPrefix="uc" TagName="btnbf" Src="~/common/btnbf.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>pop010101f</title>
    <link href="../common/stylesbf.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="../common/common.js"></script>
    <script type="text/javascript" src="pop0101.js"></script>
</head>
<body>
    <%-- 使用者單筆:代號、姓名、密碼,右邊為已給的角色(存檔時以逗號串在 TextValue) --%>
    <form id="form1" runat="server" onsubmit="keepList('userole', 'TextValue');">
    <uc:btnbf ID="btnhandle1" runat="server" />
    <belneren:iPanel ID="panel1" runat="server">
        <table class="form">
            <tr><td class="title">empid</td><td><belneren:iTextBox ID="empid" runat="server" /></td></tr>
            <tr><td class="title">empname</td><td><belneren:iTextBox ID="empname" runat="server" /></td></tr>
            <tr><td class="title">userpwd</td><td><belneren:iTextBox ID="userpwd" runat="server" TextMode="Password" /></td></tr>
        </table>
        <table class="form">
            <tr>
                <td><belneren:iListBox ID="roleid" runat="server" DataTextField="rolename" DataValueField="roleid" SelectionMode="Multiple" Rows="8" /></td>
                <td><input type="button" value="&gt;" onclick="moveList('roleid', 'userole');" /><br /><input type="button" value="&lt;" onclick="moveList('userole', 'roleid');" /></td>
                <td><belneren:iListBox ID="userole" runat="server" DataTextField="rolename" DataValueField="roleid" SelectionMode="Multiple" Rows="8" /></td>
            </tr>
        </table>
        <belneren:iTextBox ID="TextValue" runat="server" style="display:none" />
    </belneren:iPanel>
    </form>
</body>
</html>
