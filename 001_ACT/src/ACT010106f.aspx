<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010106f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010106f</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <tr><td class="title">courseid</td><td><belneren:iTextBox ID="courseid" runat="server" /></td></tr>
            <tr><td class="title">name</td><td><belneren:iTextBox ID="name" runat="server" /></td></tr>
            <tr><td class="title">groupid</td><td><belneren:iDropDownList ID="groupid" runat="server" /></td></tr>
            <tr><td class="title">shortname</td><td><belneren:iTextBox ID="shortname" runat="server" /></td></tr>
            <tr><td class="title">engname</td><td><belneren:iTextBox ID="engname" runat="server" /></td></tr>
            <tr><td class="title">vscourseid</td><td><belneren:iDropDownInput ID="vscourseid" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="courseid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="compid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="coursebid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="name_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
        <belneren:iTextBox ID="compid_ParentKey" runat="server" />
        <belneren:iTextBox ID="courseid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="actcourseb">
            <Columns>
                <belneren:iBoundField DataValueField="courseid" HeaderText="courseid" />
                <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                <belneren:iBoundField DataValueField="coursebid" HeaderText="coursebid" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="name" HeaderText="name" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
