<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Right.POP010102f" %>
<%@ Register TagPrefix="uc" TagName="btnbf" Src="~/common/btnbf.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>pop010102f</title>
    <link href="../common/stylesbf.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="../common/common.js"></script>
    <script type="text/javascript" src="pop0101.js"></script>
</head>
<body>
    <%-- 角色單筆:代號、名稱,右邊為角色的使用者(存檔時以逗號串在 TextValue) --%>
    <form id="form1" runat="server" onsubmit="keepList('userid', 'TextValue');">
    <uc:btnbf ID="btnhandle1" runat="server" />
    <belneren:iPanel ID="panel1" runat="server">
        <table class="form">
            <tr><td class="title">RoleID</td><td><belneren:iTextBox ID="RoleID" runat="server" /></td></tr>
            <tr><td class="title">RoleName</td><td><belneren:iTextBox ID="RoleName" runat="server" /></td></tr>
        </table>
        <table class="form">
            <tr>
                <td><belneren:iListBox ID="empid" runat="server" DataTextField="username" DataValueField="userid" SelectionMode="Multiple" Rows="8" /></td>
                <td><input type="button" value="&gt;" onclick="moveList('empid', 'userid');" /><br /><input type="button" value="&lt;" onclick="moveList('userid', 'empid');" /></td>
                <td><belneren:iListBox ID="userid" runat="server" DataTextField="username" DataValueField="userid" SelectionMode="Multiple" Rows="8" /></td>
            </tr>
        </table>
        <belneren:iTextBox ID="TextValue" runat="server" style="display:none" />
    </belneren:iPanel>
    </form>
</body>
</html>
