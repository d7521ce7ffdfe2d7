<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ClassMasterEditPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0108f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <tr><td class="title">classhid</td><td><belneren:iTextBox ID="classhid" runat="server" /></td></tr>
            <tr><td class="title">classhname</td><td><belneren:iTextBox ID="classhname" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="classhid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="classmid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="classmname_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
        <belneren:iTextBox ID="classhid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="assclassm">
            <Columns>
                <belneren:iBoundField DataValueField="classhid" HeaderText="classhid" />
                <belneren:iBoundField DataValueField="classmid" HeaderText="classmid" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="classmname" HeaderText="classmname" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
