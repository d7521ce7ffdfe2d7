<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0108sf" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0108bf</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="classhid" runat="server" />
            <tr><td class="title">classmid</td><td><belneren:iTextBox ID="classmid" runat="server" /></td></tr>
            <tr><td class="title">classmname</td><td><belneren:iTextBox ID="classmname" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="classhid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="classmid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="classbid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="classbname_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
        <belneren:iTextBox ID="classhid_ParentKey" runat="server" />
        <belneren:iTextBox ID="classmid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="assclassb">
            <Columns>
                <belneren:iBoundField DataValueField="classhid" HeaderText="classhid" />
                <belneren:iBoundField DataValueField="classmid" HeaderText="classmid" />
                <belneren:iBoundField DataValueField="classbid" HeaderText="classbid" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="classbname" HeaderText="classbname" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
