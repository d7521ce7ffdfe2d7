<%@ Page Language="C#" AutoEventWireup="true" Inherits="PurchaseOrder.UniPriceEditPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0101f</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <tr><td class="title">productid</td><td><belneren:iTextBox ID="productid" runat="server" /></td></tr>
            <tr><td class="title">productname</td><td><belneren:iTextBox ID="productname" runat="server" /></td></tr>
            <tr><td class="title">spec</td><td><belneren:iTextBox ID="spec" runat="server" /></td></tr>
            <tr><td class="title">stprice</td><td><belneren:iTextBoxNumeric ID="stprice" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="compid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="productid_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="bodyno_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="codeuni_GridViewEdit" runat="server" />
        <belneren:iSelectDate ID="ddate_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="uniprice_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
        <belneren:iTextBox ID="compid_ParentKey" runat="server" />
        <belneren:iTextBox ID="productid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="prouniprice">
            <Columns>
                <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                <belneren:iBoundField DataValueField="productid" HeaderText="productid" />
                <belneren:iBoundField DataValueField="bodyno" HeaderText="bodyno" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="codeuni" DataTextField="apcodeb_othername" HeaderText="codeuni" />
                <belneren:iBoundField DataValueField="ddate" HeaderText="ddate" />
                <belneren:iBoundField DataValueField="uniprice" HeaderText="uniprice" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
