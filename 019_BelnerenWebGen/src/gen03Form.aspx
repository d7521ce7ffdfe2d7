<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen03Form.aspx.vb" Inherits="Belneren.Web.Gen.gen03Form" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業定義(執行環境)</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        var ParentPage_NPG = '';
        // 欄位的樣式與多語系設定(setALLHandle)
        function OpenWindow(pt, query) { window.open('setALLHandle.aspx?pt=' + pt + '&' + query, 'setting', 'width=600,height=400,resizable=yes,scrollbars=yes'); }
        function setLanguage(query) { window.open('setALLHandle.aspx?' + query, 'setting', 'width=600,height=400,resizable=yes,scrollbars=yes'); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <input type="hidden" id="oPid" runat="server" />
        <belneren:iPanel ID="panel1" runat="server">
        <belneren:iLiteral ID="ILiteral1" runat="server" Text="pgid：" />
        <belneren:iTextBox ID="pgid" runat="server" />
        <belneren:iLiteral ID="Iliteral2" runat="server" Text="name：" />
        <belneren:iTextBox ID="name" runat="server" />
        <belneren:iShowDialog ID="ishow" runat="server" Visible="false" />
        <belneren:iTextBox ID="titlekey" runat="server" />
        <belneren:iLiteral ID="ILiteral38" runat="server" Text="loadaftersave：" />
        <belneren:iCheckBox ID="loadaftersave" runat="server" />
        <belneren:iLiteral ID="ILiteral13" runat="server" Text="isdisplay：" />
        <belneren:iCheckBox ID="isdisplay" runat="server" />
        <belneren:iTextBox ID="codept" runat="server" />
        <belneren:iTextBox ID="pid" runat="server" />
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="fname" runat="server" />
        <belneren:iTextBox ID="fid" runat="server" />
        <belneren:iTextBox ID="extbname" runat="server" />
        <belneren:iDropDownList ID="fieldtype" runat="server" />
        <belneren:iDropDownList ID="codeft" runat="server" />
        <belneren:iDropDownList ID="codeftg" runat="server" />
        <belneren:iDropDownList ID="codedf" runat="server" />
        <belneren:iDropDownList ID="grouptype" runat="server" />
        <belneren:iDropDownList ID="isorder" runat="server" />
        <belneren:iTextBox ID="memo" runat="server" />
        <belneren:iTextBoxNumeric ID="precision" runat="server" />
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" style="display:none" />
        <table><tr id="tabpagebar" runat="server"><td id="MasterGridTd" runat="server">MasterGridTd</td><td id="MasterFormTd" runat="server">MasterFormTd</td><td id="DetailGridTd" runat="server">DetailGridTd</td><td id="DetailFormTd" runat="server">DetailFormTd</td><td id="ReportSetTd" runat="server">ReportSetTd</td><td id="ReportQueryTd" runat="server">ReportQueryTd</td><td id="ReportContentTd" runat="server">ReportContentTd</td><td id="BatchContentTd" runat="server">BatchContentTd</td><td id="TjReportTd" runat="server">TjReportTd</td><td id="newgid" runat="server">newgid</td></tr></table>
        <belneren:iLiteral ID="ILiteral11" runat="server" Text="g_formtype：" />
        <belneren:iDropDownList ID="g_formtype" runat="server" />
        <belneren:iLiteral ID="g_ILiteral12" runat="server" Text="g_numonpage：" />
        <belneren:iTextBoxNumeric ID="g_numonpage" runat="server" />
        <belneren:iTextBox ID="g_gid" runat="server" />
        <belneren:iLiteral ID="ILiteral18" runat="server" Text="g_isfax：" />
        <belneren:iCheckBox ID="g_isfax" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="MasterGridView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="isdisplay" HeaderText="isdisplay" />
        <belneren:iBoundField DataValueField="IsPrint" HeaderText="IsPrint" />
        <belneren:iBoundField DataValueField="precision" HeaderText="precision" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <belneren:iLiteral ID="ILiteral91" runat="server" Text="g_document：" />
        <belneren:iTextBox ID="g_document" runat="server" />
        <belneren:iLiteral ID="ILiteral92" runat="server" Text="g_mtalign：" />
        <belneren:iCheckBox ID="g_mtalign" runat="server" />
        <belneren:iTextBox ID="f_gid" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="MasterFormView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="isdisplay" HeaderText="isdisplay" />
        <belneren:iBoundField DataValueField="isdisable" HeaderText="isdisable" />
        <belneren:iBoundField DataValueField="autopb" HeaderText="autopb" />
        <belneren:iBoundField DataValueField="allownull" HeaderText="allownull" />
        <belneren:iBoundField DataValueField="colspan" HeaderText="colspan" />
        <belneren:iBoundField DataValueField="precision" HeaderText="precision" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <belneren:iTextBox ID="bg_gid" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel3" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="DetailGridView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="isdisplay" HeaderText="isdisplay" />
        <belneren:iBoundField DataValueField="isquery" HeaderText="isquery" />
        <belneren:iBoundField DataValueField="allownull" HeaderText="allownull" />
        <belneren:iBoundField DataValueField="isordername" HeaderText="isordername" />
        <belneren:iBoundField DataValueField="precision" HeaderText="precision" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <belneren:iTextBox ID="bf_gid" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel4" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="DetailFormView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="isdisplay" HeaderText="isdisplay" />
        <belneren:iBoundField DataValueField="isdisable" HeaderText="isdisable" />
        <belneren:iBoundField DataValueField="autopb" HeaderText="autopb" />
        <belneren:iBoundField DataValueField="allownull" HeaderText="allownull" />
        <belneren:iBoundField DataValueField="colspan" HeaderText="colspan" />
        <belneren:iBoundField DataValueField="precision" HeaderText="precision" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel6" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="ReportQueryView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel7" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="ReportContentView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="isdisplay" HeaderText="isdisplay" />
        <belneren:iBoundField DataValueField="isgroup" HeaderText="isgroup" />
        <belneren:iBoundField DataValueField="grouptype" HeaderText="grouptype" />
        <belneren:iBoundField DataValueField="precision" HeaderText="precision" />
        <belneren:iBoundField DataValueField="separator" HeaderText="separator" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <belneren:iLiteral ID="ILiteral50" runat="server" Text="batch_gid：" />
        <belneren:iTextBox ID="batch_gid" runat="server" />
        <belneren:iTextBox ID="batch_document" runat="server" />
        <belneren:iShowDialog ID="ishowkey" runat="server" Visible="false" />
        <asp:UpdatePanel ID="UpdatePanel18" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="BatchContentView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel19" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iEditGridView ID="TjReportView" runat="server" AutoGenerateColumns="false">
        <Columns>
        <belneren:iBoundField DataValueField="fid" HeaderText="fid" />
        <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
        <belneren:iBoundField DataValueField="titlekey1" HeaderText="titlekey1" />
        <belneren:iBoundField DataValueField="porder" HeaderText="porder" />
        <belneren:iBoundField DataValueField="isquery" HeaderText="isquery" />
        <belneren:iBoundField DataValueField="isdisplay" HeaderText="isdisplay" />
        <belneren:iBoundField DataValueField="precision" HeaderText="precision" />
        <belneren:iBoundField DataValueField="titlestyles" HeaderText="..." ControlType="ScriptButton" />
        <belneren:iBoundField DataValueField="datastyles" HeaderText="..." ControlType="ScriptButton" />
        </Columns>
        </belneren:iEditGridView>
        </ContentTemplate></asp:UpdatePanel>
        <belneren:iTextBox ID="report_gid" runat="server" />
        <belneren:iTextBox ID="maintitletype" runat="server" />
        <belneren:iTextBox ID="maintitle" runat="server" />
        <belneren:iLiteral ID="Iliteral57" runat="server" Text="" />
        <belneren:iLiteral ID="ILiteral59" runat="server" Text="" />
        <belneren:iLiteral ID="Iliteral60" runat="server" Text="mtStyles：" />
        <belneren:iTextBox ID="mtStyles" runat="server" />
        <belneren:iShowDialog ID="IShowDialog1" runat="server" Visible="false" />
        <belneren:iLiteral ID="Iliteral61" runat="server" Text="pagetitle：" />
        <belneren:iTextBox ID="pagetitle" runat="server" />
        <belneren:iTextBox ID="ptStyles" runat="server" />
        <belneren:iShowDialog ID="IShowDialog2" runat="server" Visible="false" />
        <belneren:iLiteral ID="Iliteral62" runat="server" Text="pagenumberstyle：" />
        <belneren:iDropDownList ID="pagenumberstyle" runat="server" />
        <belneren:iTextBox ID="pnStyles" runat="server" />
        <belneren:iShowDialog ID="IShowDialog3" runat="server" Visible="false" />
        <belneren:iLiteral ID="Iliteral63" runat="server" Text="makedatestyle：" />
        <belneren:iDropDownList ID="makedatestyle" runat="server" />
        <belneren:iTextBox ID="mdStyles" runat="server" />
        <belneren:iShowDialog ID="IShowDialog4" runat="server" Visible="false" />
        <belneren:iTextBox ID="gptitlestyle" runat="server" />
        <belneren:iShowDialog ID="IShowDialog5" runat="server" Visible="false" />
        <belneren:iTextBox ID="groupfooter" runat="server" />
        <belneren:iShowDialog ID="ishowgf" runat="server" Visible="false" />
        <belneren:iTextBox ID="gpdatastyle" runat="server" />
        <belneren:iShowDialog ID="IShowDialog6" runat="server" Visible="false" />
        <belneren:iTextBox ID="totaltitle" runat="server" />
        <belneren:iShowDialog ID="ishowtt" runat="server" Visible="false" />
        <belneren:iTextBox ID="totalstyle" runat="server" />
        <belneren:iShowDialog ID="IShowDialog7" runat="server" Visible="false" />
        <belneren:iTextBox ID="reportheader" runat="server" />
        <belneren:iTextBox ID="rphclassname" runat="server" />
        <belneren:iTextBox ID="rphstyle" runat="server" />
        <belneren:iTextBox ID="reportfooter" runat="server" />
        <belneren:iShowDialog ID="ishowrf" runat="server" Visible="false" />
        <belneren:iTextBox ID="rpfstyle" runat="server" />
        <belneren:iShowDialog ID="IShowDialog8" runat="server" Visible="false" />
        <belneren:iLiteral ID="Iliteral64" runat="server" Text="papersize：" />
        <belneren:iDropDownList ID="papersize" runat="server" />
        <belneren:iLiteral ID="Iliteral65" runat="server" Text="paperhv：" />
        <belneren:iDropDownList ID="paperhv" runat="server" />
        <belneren:iLiteral ID="Iliteral66" runat="server" Text="" />
        <asp:UpdatePanel ID="UpdatePanel20" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iTextBoxNumeric ID="paperwidth" runat="server" />
        <belneren:iLiteral ID="Iliteral67" runat="server" Text="leftmargin：" />
        <belneren:iTextBoxNumeric ID="leftmargin" runat="server" />
        <belneren:iLiteral ID="Iliteral68" runat="server" Text="rightmargin：" />
        <belneren:iTextBoxNumeric ID="rightmargin" runat="server" />
        <belneren:iLiteral ID="Iliteral69" runat="server" Text="" />
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel21" runat="server" UpdateMode="Conditional"><ContentTemplate>
        <belneren:iTextBoxNumeric ID="paperheight" runat="server" />
        <belneren:iLiteral ID="Iliteral70" runat="server" Text="topmargin：" />
        <belneren:iTextBoxNumeric ID="topmargin" runat="server" />
        <belneren:iLiteral ID="Iliteral71" runat="server" Text="bottommargin：" />
        <belneren:iTextBoxNumeric ID="bottommargin" runat="server" />
        </ContentTemplate></asp:UpdatePanel>
        <asp:Button ID="MasterGridQuery" runat="server" Text="MasterGridQuery" style="display:none" />
        <asp:Button ID="MasterFormQuery" runat="server" Text="MasterFormQuery" style="display:none" />
        <asp:Button ID="DetailGridQuery" runat="server" Text="DetailGridQuery" style="display:none" />
        <asp:Button ID="DetailFormQuery" runat="server" Text="DetailFormQuery" style="display:none" />
        <asp:Button ID="ReportQueryQuery" runat="server" Text="ReportQueryQuery" style="display:none" />
        <asp:Button ID="ReportContentQuery" runat="server" Text="ReportContentQuery" style="display:none" />
        <asp:Button ID="BatchQueryQuery" runat="server" Text="BatchQueryQuery" style="display:none" />
        <asp:Button ID="BatchContentQuery" runat="server" Text="BatchContentQuery" style="display:none" />
        <asp:Button ID="TjReportQuery" runat="server" Text="TjReportQuery" style="display:none" />
        <asp:Button ID="BatchAllQuery" runat="server" Text="BatchAllQuery" style="display:none" />
        <asp:Button ID="ReportAllQuery" runat="server" Text="ReportAllQuery" style="display:none" />
        <asp:Button ID="NewFormQuery" runat="server" Text="NewFormQuery" style="display:none" />
        <belneren:iTextBox ID="PostTag" runat="server" />
        <belneren:iTextBox ID="TabpageStatu" runat="server" />
        <belneren:iTextBox ID="allGid" runat="server" />
    </form>
</body>
</html>
