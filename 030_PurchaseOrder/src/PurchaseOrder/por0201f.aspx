<%@ Page Language="C#" AutoEventWireup="true" Inherits="PurchaseOrder.por0201f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0201f</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <oish:iHtmlInputHidden ID="compid" runat="server" />
        <oish:iHtmlInputHidden ID="orderman" runat="server" />
        <oish:iHtmlInputHidden ID="taxrate" runat="server" />
        <oish:iHtmlInputHidden ID="tel" runat="server" />
        <oish:iHtmlInputHidden ID="begdate" runat="server" />
        <oish:iHtmlInputHidden ID="enddate" runat="server" />
        <oish:iHtmlInputHidden ID="coderem" runat="server" />
        <oish:iHtmlInputHidden ID="total" runat="server" />
        <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td>
                <td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">custid</td><td><belneren:iDropDownInput ID="custid" runat="server" OnOnSelectedChange="custid_OnSelectedChange" /></td>
                <td class="title">caseno</td><td><belneren:iTextBox ID="caseno" runat="server" /></td></tr>
            <tr><td class="title">userid</td><td><asp:UpdatePanel ID="up1" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iDropDownInput ID="userid" runat="server" /></ContentTemplate></asp:UpdatePanel></td>
                <td class="title">ispreorder</td><td><belneren:iCheckBox ID="ispreorder" runat="server" /></td></tr>
            <tr><td class="title">addr</td><td><asp:UpdatePanel ID="up2" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iDropDownInput ID="addr" runat="server" /></ContentTemplate></asp:UpdatePanel></td>
                <td class="title">codetx</td><td><belneren:iDropDownList ID="codetx" runat="server" /></td></tr>
            <tr><td class="title">amt</td><td><belneren:iTextBoxNumeric ID="amt" runat="server" /></td>
                <td class="title">prepay</td><td><belneren:iTextBoxNumeric ID="prepay" runat="server" /></td></tr>
            <tr><td class="title">codepz</td><td><belneren:iDropDownList ID="codepz" runat="server" /></td>
                <td class="title">codetpa</td><td><belneren:iDropDownList ID="codetpa" runat="server" /></td></tr>
            <tr><td class="title">checkdate</td><td><belneren:iTextBoxNumeric ID="checkdate" runat="server" /></td>
                <td class="title">contack</td><td><belneren:iTextBox ID="contack" runat="server" /></td></tr>
            <tr><td class="title">cmotel</td><td><belneren:iTextBox ID="cmotel" runat="server" /></td>
                <td class="title">closed</td><td><belneren:iCheckBox ID="closed" runat="server" /></td></tr>
            <tr><td class="title">closedate</td><td><belneren:iSelectDate ID="closedate" runat="server" /></td>
                <td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="compid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="ddate_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="hid_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="bodyno_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="productid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="spec_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="machid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="codecol_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="codeuni_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="num_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="uniprice_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="amt_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="bkqty_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="flag_GridViewEdit" runat="server" />
        <belneren:iSelectDate ID="pdate_GridViewEdit" runat="server" />
        <belneren:iCheckBox ID="iszg_GridViewEdit" runat="server" />
        <belneren:iCheckBox ID="isjf_GridViewEdit" runat="server" />
        <belneren:iDropDownList ID="coderem_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="shid_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="sbodyno_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
        <belneren:iTextBox ID="compid_ParentKey" runat="server" />
        <belneren:iTextBox ID="ddate_ParentKey" runat="server" />
        <belneren:iTextBox ID="hid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="pororderb">
            <Columns>
                <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                <belneren:iBoundField DataValueField="ddate" HeaderText="ddate" />
                <belneren:iBoundField DataValueField="hid" HeaderText="hid" />
                <belneren:iBoundField DataValueField="bodyno" HeaderText="bodyno" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="productid" DataTextField="products_productname" HeaderText="productid" />
                <belneren:iBoundField DataValueField="spec" HeaderText="spec" />
                <belneren:iBoundField DataValueField="machid" DataTextField="mrpmach_machname" HeaderText="machid" />
                <belneren:iBoundField DataValueField="codecol" DataTextField="u1_othername" HeaderText="codecol" />
                <belneren:iBoundField DataValueField="codeuni" DataTextField="apcodeb_othername" HeaderText="codeuni" />
                <belneren:iBoundField DataValueField="num" HeaderText="num" />
                <belneren:iBoundField DataValueField="uniprice" HeaderText="uniprice" />
                <belneren:iBoundField DataValueField="amt" HeaderText="amt" />
                <belneren:iBoundField DataValueField="bkqty" HeaderText="bkqty" />
                <belneren:iBoundField DataValueField="flag" HeaderText="flag" />
                <belneren:iBoundField DataValueField="pdate" HeaderText="pdate" />
                <belneren:iBoundField DataValueField="iszg" HeaderText="iszg" />
                <belneren:iBoundField DataValueField="isjf" HeaderText="isjf" />
                <belneren:iBoundField DataValueField="coderem" DataTextField="rem_othername" HeaderText="coderem" />
                <belneren:iBoundField DataValueField="shid" HeaderText="shid" />
                <belneren:iBoundField DataValueField="sbodyno" HeaderText="sbodyno" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
