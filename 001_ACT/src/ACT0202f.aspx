<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT0202f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT0202f</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="updid" runat="server" />
            <oish:iHtmlInputHidden ID="updtime" runat="server" />
            <oish:iHtmlInputHidden ID="isprotr" runat="server" />
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">codeacc</td><td><belneren:iDropDownList ID="codeacc" runat="server" /></td></tr>
            <tr><td class="title">empid</td><td><belneren:iDropDownList ID="empid" runat="server" /></td></tr>
            <tr><td class="title">crval</td><td><belneren:iTextBoxNumeric ID="crval" runat="server" /></td></tr>
            <tr><td class="title">deval</td><td><belneren:iTextBoxNumeric ID="deval" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="compid_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="porder_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="hid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="courseid_GridViewEdit" runat="server" DataSchema="ACT0202f" FieldID="courseid" />
        <belneren:iDropDownList ID="coursebid_GridViewEdit" runat="server" />
        <belneren:iDropDownInput ID="deptid_GridViewEdit" runat="server" DataSchema="ACT0202f" FieldID="deptid" />
        <belneren:iTextBoxDate ID="ddate_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="promemo_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="crval_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="deval_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="yymm_GridViewEdit" runat="server" />
        <belneren:iTextBoxNumeric ID="bodyno_GridViewEdit" runat="server" />
        <belneren:iTextBox ID="custid_GridViewEdit" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
        <belneren:iTextBox ID="compid_ParentKey" runat="server" />
        <belneren:iTextBox ID="ddate_ParentKey" runat="server" />
        <belneren:iTextBox ID="hid_ParentKey" runat="server" />
    </belneren:iPanel>
    <asp:UpdatePanel ID="iEditGridView_UpdatePanel1" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false" TableName="actprocessb">
            <Columns>
                <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
                <belneren:iBoundField DataValueField="hid" HeaderText="hid" />
                <belneren:iBoundField DataValueField="courseid" HeaderText="courseid" />
                <belneren:iBoundField DataValueField="coursebid" HeaderText="coursebid" />
                <belneren:iBoundField DataValueField="deptid" HeaderText="deptid" />
                <belneren:iBoundField DataValueField="ddate" HeaderText="ddate" />
                <belneren:iBoundField DataValueField="promemo" HeaderText="promemo" />
                <belneren:iBoundField DataValueField="crval" HeaderText="crval" />
                <belneren:iBoundField DataValueField="deval" HeaderText="deval" />
                <belneren:iBoundField DataValueField="yymm" HeaderText="yymm" />
                <belneren:iBoundField DataValueField="bodyno" HeaderText="bodyno" isPrimaryKey="true" />
                <belneren:iBoundField DataValueField="custid" HeaderText="custid" />
            </Columns>
        </belneren:iEditGridView>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="QueryBtn" runat="server" Text="Query" OnClick="QueryBtn_Click" style="display:none" />
    </form>
</body>
</html>
