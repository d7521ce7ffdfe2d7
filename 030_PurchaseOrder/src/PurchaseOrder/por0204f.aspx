<%@ Page Language="C#" AutoEventWireup="true" Inherits="PurchaseOrder.por0204f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0204f</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <oish:iHtmlInputHidden ID="compid" runat="server" />
        <oish:iHtmlInputHidden ID="ordid" runat="server" />
        <oish:iHtmlInputHidden ID="codetx" runat="server" />
        <oish:iHtmlInputHidden ID="taxrate" runat="server" />
        <oish:iHtmlInputHidden ID="taxval" runat="server" />
        <oish:iHtmlInputHidden ID="credit" runat="server" />
        <oish:iHtmlInputHidden ID="scredit" runat="server" />
        <oish:iHtmlInputHidden ID="closed" runat="server" />
        <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td>
                <td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">custid</td><td><belneren:iDropDownInput ID="custid" runat="server" OnOnSelectedChange="custid_OnSelectedChange" /></td>
                <td class="title">exhid</td><td><asp:UpdatePanel ID="upexhid" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iDropDownList ID="exhid" runat="server" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">amt</td><td><belneren:iTextBoxNumeric ID="amt" runat="server" /></td>
                <td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <asp:Button ID="inport" runat="server" Text="Import" OnClick="inport_Click" />
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
        <belneren:iTextBox ID="compid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="exhid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="hid_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="bodyno_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="exbodyno_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="productid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="spec_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="codecol_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="codeuni_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="stkid_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="outnum_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="qty_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="oqty_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="uniprice_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="amt_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" style="display:none">
        <belneren:iTextBox ID="compid_ParentKey" runat="server" />
        <belneren:iTextBox ID="hid_ParentKey" runat="server" />
        <belneren:iTextBox ID="exhid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="porexportbkb">
            <Columns>
                <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                <belneren:iBoundField DataValueField="exhid" HeaderText="exhid" />
                <belneren:iBoundField DataValueField="hid" HeaderText="hid" />
                <belneren:iBoundField DataValueField="bodyno" HeaderText="bodyno" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="exbodyno" HeaderText="exbodyno" />
                <belneren:iBoundField DataValueField="productid" DataTextField="products_productname" HeaderText="productid" />
                <belneren:iBoundField DataValueField="spec" DataTextField="spec_specname" HeaderText="spec" />
                <belneren:iBoundField DataValueField="codecol" DataTextField="u1_othername" HeaderText="codecol" />
                <belneren:iBoundField DataValueField="codeuni" DataTextField="apcodeb_othername" HeaderText="codeuni" />
                <belneren:iBoundField DataValueField="stkid" DataTextField="minstock_stkname" HeaderText="stkid" />
                <belneren:iBoundField DataValueField="outnum" HeaderText="outnum" />
                <belneren:iBoundField DataValueField="qty" HeaderText="qty" />
                <belneren:iBoundField DataValueField="oqty" HeaderText="oqty" />
                <belneren:iBoundField DataValueField="uniprice" HeaderText="uniprice" />
                <belneren:iBoundField DataValueField="amt" HeaderText="amt" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
