<%@ Page Language="C#" AutoEventWireup="true" Inherits="SOR.SYJ0102f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SYJ0102f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sMasterFormToolBar ID="btn" runat="server" DataSchema="SYJ0102f" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <oish:iHtmlInputHidden ID="compid" runat="server" />
        <oish:iHtmlInputHidden ID="catset" runat="server" />
        <oish:iHtmlInputHidden ID="imgsrc" runat="server" />
        <table>
            <tr><td class="title">productid</td><td><belneren:iTextBox ID="productid" runat="server" /></td>
                <td rowspan="5"><asp:Image ID="img" runat="server" />
                    <table id="nopic" runat="server"><tr><td>No picture</td></tr></table></td></tr>
            <tr><td class="title">productname</td><td><belneren:iTextBox ID="productname" runat="server" /></td></tr>
            <tr><td class="title">band</td><td><belneren:iTextBox ID="band" runat="server" /></td></tr>
            <tr><td class="title">codequo</td><td><belneren:iDropDownInput ID="codequo" runat="server" /></td></tr>
            <tr><td class="title">descriptionpublic</td><td><belneren:iTextBox ID="descriptionpublic" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <oish:iHtmlInputHidden ID="newload" runat="server" />
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
        <belneren:iTextBox ID="g_productid" runat="server" />
        <belneren:iDropDownInput ID="matid" runat="server" />
        <belneren:iTextBox ID="matname" runat="server" />
        <belneren:iTextBoxNumeric ID="qty" runat="server" />
        <belneren:iDropDownList ID="codeas" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" />
    <div style="display:none">
        <asp:TextBox ID="execStr" runat="server" />
        <asp:Button ID="btnDelAs" runat="server" OnClick="btnDelAs_Click" />
        <asp:Button ID="btnStoreCat" runat="server" OnClick="btnStoreCat_Click" />
        <asp:Button ID="btnTotCat" runat="server" OnClick="btnTotCat_Click" />
        <asp:Button ID="btnAsQuery" runat="server" OnClick="btnAsQuery_Click" />
    </div>
    <table id="buttontable" runat="server">
        <tr id="tabpagebar" runat="server"><td id="asGridTD" runat="server">
            <asp:UpdatePanel ID="UpdatePanel3" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
                <belneren:iEditGridView ID="asGridView" runat="server" AutoGenerateColumns="false" TableName="syj_productas">
                    <Columns>
                        <belneren:iBoundField DataValueField="compid" HeaderText="compid" />
                        <belneren:iBoundField DataValueField="productid" HeaderText="productid" />
                        <belneren:iBoundField DataValueField="matid" DataTextField="matname" HeaderText="matid" isPrimaryKey="true" />
                        <belneren:iBoundField DataValueField="qty" HeaderText="qty" />
                        <belneren:iBoundField DataValueField="codeas" DataTextField="othername" HeaderText="codeas" />
                    </Columns>
                </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </td></tr>
    </table>
    </form>
</body>
</html>
