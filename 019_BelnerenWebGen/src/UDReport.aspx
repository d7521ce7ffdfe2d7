<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="UDReport.aspx.vb" Inherits="Belneren.Web.Gen.UDReport" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>報表定義(執行環境)</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iPanel ID="IPanel1" runat="server">
            <belneren:iLiteral ID="ILiteral1" runat="server" Text="作業代碼：" /><belneren:iTextBox ID="pgid" runat="server" />
            <belneren:iLiteral ID="Iliteral2" runat="server" Text="作業名稱：" /><belneren:iTextBox ID="name" runat="server" />
            <belneren:iShowDialog ID="ishow" runat="server" Visible="false" /><belneren:iTextBox ID="titlekey" runat="server" />
        </belneren:iPanel>
        <belneren:iPanel ID="IPanel2" runat="server">
            <belneren:iLiteral ID="Iliteral64" runat="server" Text="紙張：" /><belneren:iDropDownList ID="papersize" runat="server" />
            <belneren:iLiteral ID="Iliteral65" runat="server" Text="方向：" /><belneren:iDropDownList ID="paperhv" runat="server" />
            <belneren:iLiteral ID="Iliteral66" runat="server" Text="寬/左右邊界：" />
            <asp:UpdatePanel ID="UpdatePanel20" runat="server" UpdateMode="Conditional"><ContentTemplate>
                <belneren:iTextBoxNumeric ID="paperwidth" runat="server" />
                <belneren:iLiteral ID="Iliteral67" runat="server" /><belneren:iTextBoxNumeric ID="leftmargin" runat="server" />
                <belneren:iLiteral ID="Iliteral68" runat="server" /><belneren:iTextBoxNumeric ID="rightmargin" runat="server" />
            </ContentTemplate></asp:UpdatePanel>
            <belneren:iLiteral ID="Iliteral69" runat="server" Text="高/上下邊界：" />
            <asp:UpdatePanel ID="UpdatePanel21" runat="server" UpdateMode="Conditional"><ContentTemplate>
                <belneren:iTextBoxNumeric ID="paperheight" runat="server" />
                <belneren:iLiteral ID="Iliteral70" runat="server" /><belneren:iTextBoxNumeric ID="topmargin" runat="server" />
                <belneren:iLiteral ID="Iliteral71" runat="server" /><belneren:iTextBoxNumeric ID="bottommargin" runat="server" />
            </ContentTemplate></asp:UpdatePanel>
            <belneren:iLiteral ID="Iliteral72" runat="server" Text="每頁筆數：" /><belneren:iTextBoxNumeric ID="numonpage" runat="server" />
            <belneren:iLiteral ID="Iliteral73" runat="server" Text="列高：" /><belneren:iTextBoxNumeric ID="rowheight" runat="server" />
            <belneren:iLiteral ID="Iliteral74" runat="server" Text="分組換頁：" /><belneren:iCheckBox ID="pagebreakgroupafter" runat="server" />
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
            <belneren:iTextBox ID="fname" runat="server" />
            <belneren:iDropDownList ID="grouptype" runat="server" />
        </belneren:iPanel>
        <belneren:iEditGridView ID="ReportContentView" runat="server" AutoGenerateColumns="false">
            <Columns>
                <belneren:iBoundField DataValueField="fid" HeaderText="欄位" />
                <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlID="fname" />
                <belneren:iBoundField DataValueField="porder" HeaderText="順序" />
                <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" />
                <belneren:iBoundField DataValueField="grouptype" HeaderText="分組" ControlID="grouptype" />
            </Columns>
        </belneren:iEditGridView>
    </form>
</body>
</html>
