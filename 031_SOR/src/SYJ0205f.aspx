<%@ Page Language="C#" AutoEventWireup="true" Inherits="SOR.SYJ0205f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SYJ0205f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" DataSchema="SYJ0205f" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <oish:iHtmlInputHidden ID="compid" runat="server" />
        <oish:iHtmlInputHidden ID="codebsi" runat="server" />
        <oish:iHtmlInputHidden ID="picsrc" runat="server" />
        <table>
            <tr><td class="title">matid</td><td><belneren:iTextBox ID="matid" runat="server" /></td>
                <td rowspan="5"><asp:Image ID="img" runat="server" />
                    <table id="nopic" runat="server"><tr><td>No picture</td></tr></table></td></tr>
            <tr><td class="title">matname</td><td><belneren:iTextBox ID="matname" runat="server" /></td></tr>
            <tr><td class="title">codequo</td><td><belneren:iDropDownInput ID="codequo" runat="server" /></td></tr>
            <tr><td class="title">safeqty</td><td><belneren:iTextBoxNumeric ID="safeqty" runat="server" /></td></tr>
            <tr><td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <oish:iHtmlInputHidden ID="newload" runat="server" />
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="g_compid" runat="server" />
        <belneren:iTextBox ID="g_matid" runat="server" />
        <belneren:iDropDownInput ID="codecol" runat="server" />
        <belneren:iDropDownInput ID="spec" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" />
    <div style="display:none">
        <asp:TextBox ID="execStr" runat="server" />
        <asp:Button ID="btnDelCol" runat="server" OnClick="btnDelCol_Click" />
        <asp:Button ID="btnDelSpec" runat="server" OnClick="btnDelSpec_Click" />
        <asp:Button ID="btnColQuery" runat="server" OnClick="btnColQuery_Click" />
        <asp:Button ID="btnSpecQuery" runat="server" OnClick="btnSpecQuery_Click" />
    </div>
    <table id="buttontable" runat="server">
        <tr id="tabpagebar" runat="server"><td id="colGridTD" runat="server">codecol / spec</td></tr>
        <tr id="colGrid" runat="server"><td>
            <asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
                <belneren:iEditGridView ID="colGridView" runat="server" AutoGenerateColumns="false" TableName="materialcol">
                    <Columns>
                        <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                        <belneren:iBoundField DataValueField="matid" HeaderText="matid" />
                        <belneren:iBoundField DataValueField="codecol" DataTextField="colname" HeaderText="codecol" isPrimaryKey="true" />
                    </Columns>
                </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </td></tr>
        <tr id="specGrid" runat="server"><td>
            <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
                <belneren:iEditGridView ID="specGridView" runat="server" AutoGenerateColumns="false" TableName="materialspec">
                    <Columns>
                        <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                        <belneren:iBoundField DataValueField="matid" HeaderText="matid" />
                        <belneren:iBoundField DataValueField="spec" DataTextField="specname" HeaderText="spec" isPrimaryKey="true" />
                    </Columns>
                </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </td></tr>
    </table>
    </form>
</body>
</html>
