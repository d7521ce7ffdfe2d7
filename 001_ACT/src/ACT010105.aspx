<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010105" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010105</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sBatchToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">groupid</td><td><belneren:iDropDownInput ID="groupid" runat="server" /></td></tr>
    </table>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="courseid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="name_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
    </belneren:iPanel>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <belneren:iBoundField DataValueField="courseid" HeaderText="courseid" />
                <belneren:iBoundField DataValueField="name" HeaderText="name" />
            </Columns>
        </belneren:iEditGridView>
    </form>
</body>
</html>
