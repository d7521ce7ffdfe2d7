<%@ Page Language="C#" AutoEventWireup="true" Inherits="SOR.SOR0203f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SOR0203f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" DataSchema="SOR0203f" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <oish:iHtmlInputHidden ID="compid" runat="server" />
        <oish:iHtmlInputHidden ID="custid" runat="server" />
        <oish:iHtmlInputHidden ID="custname" runat="server" />
        <oish:iHtmlInputHidden ID="taxval" runat="server" />
        <oish:iHtmlInputHidden ID="credit" runat="server" />
        <oish:iHtmlInputHidden ID="scredit" runat="server" />
        <oish:iHtmlInputHidden ID="closed" runat="server" />
        <oish:iHtmlInputHidden ID="ncredit" runat="server" />
        <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td>
                <td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">ordid</td><td><belneren:iDropDownInput ID="ordid" runat="server" /></td>
                <td class="title">custdisp</td><td><belneren:iTextBox ID="custdisp" runat="server" /></td></tr>
            <tr><td class="title">addrid</td><td><belneren:iTextBox ID="addrid" runat="server" /></td>
                <td class="title">shipname</td><td><belneren:iTextBox ID="shipname" runat="server" /></td></tr>
            <tr><td class="title">pzname</td><td><belneren:iTextBox ID="pzname" runat="server" /></td>
                <td class="title">contack</td><td><belneren:iTextBox ID="contack" runat="server" /></td></tr>
            <tr><td class="title">cmotel</td><td><belneren:iTextBox ID="cmotel" runat="server" /></td>
                <td class="title">zipcode</td><td><belneren:iTextBox ID="zipcode" runat="server" /></td></tr>
            <tr><td class="title">codetx</td><td><belneren:iDropDownList ID="codetx" runat="server" /></td>
                <td class="title">taxrate</td><td><belneren:iTextBoxNumeric ID="taxrate" runat="server" /></td></tr>
            <tr><td class="title">amt</td><td><belneren:iTextBoxNumeric ID="amt" runat="server" /></td>
                <td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <asp:Button ID="btnImport" runat="server" Text="Import" />
    <asp:Button ID="btnp" runat="server" Text="Print" />
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
        <belneren:iTextBox ID="compid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="custid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="ddate_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="hid_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="bodyno_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="ordid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="ordbodyno_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="ordproductid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="productid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="spec_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="codecol_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="ordnum_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="qty_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="uniprice_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="amt_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="memo_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="cbodyno" runat="server" />
        <belneren:iTextBoxNumeric ID="qty" runat="server" />
        <belneren:iDropDownInput ID="matid" runat="server" />
        <belneren:iDropDownInput ID="spec" runat="server" />
        <belneren:iDropDownInput ID="codecol" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" style="display:none">
        <belneren:iTextBox ID="compid_ParentKey" runat="server" />
        <belneren:iTextBox ID="custid_ParentKey" runat="server" />
        <belneren:iTextBox ID="ddate_ParentKey" runat="server" />
        <belneren:iTextBox ID="hid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="porexportb">
            <Columns>
                <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                <belneren:iBoundField DataValueField="custid" HeaderText="custid" />
                <belneren:iBoundField DataValueField="ddate" HeaderText="ddate" />
                <belneren:iBoundField DataValueField="hid" HeaderText="hid" />
                <belneren:iBoundField DataValueField="bodyno" HeaderText="bodyno" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="ordid" HeaderText="ordid" />
                <belneren:iBoundField DataValueField="ordbodyno" HeaderText="ordbodyno" />
                <belneren:iBoundField DataValueField="ordproductid" HeaderText="ordproductid" />
                <belneren:iBoundField DataValueField="productid" DataTextField="syj_products_productname" HeaderText="productid" />
                <belneren:iBoundField DataValueField="spec" DataTextField="s_othername" HeaderText="spec" />
                <belneren:iBoundField DataValueField="codecol" DataTextField="col_othername" HeaderText="codecol" />
                <belneren:iBoundField DataValueField="ordnum" HeaderText="ordnum" />
                <belneren:iBoundField DataValueField="qty" HeaderText="qty" />
                <belneren:iBoundField DataValueField="uniprice" HeaderText="uniprice" />
                <belneren:iBoundField DataValueField="amt" HeaderText="amt" />
                <belneren:iBoundField DataValueField="memo" HeaderText="memo" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <table style="display:none"><tr id="asGrid" runat="server"><td>
        <asp:UpdatePanel ID="UpdatePanel3" runat="server" UpdateMode="Conditional">
            <ContentTemplate>
            <belneren:iEditGridView ID="asGridView" runat="server" AutoGenerateColumns="false" TableName="syj_productas" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </td></tr></table>
    <div style="display:none">
        <asp:TextBox ID="execStr" runat="server" />
        <asp:Button ID="btnDelAs" runat="server" OnClick="btnDelAs_Click" />
        <asp:Button ID="btnAsQuery" runat="server" OnClick="btnAsQuery_Click" />
    </div>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
