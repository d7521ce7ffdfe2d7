<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01process.aspx.vb" Inherits="Belneren.Web.Gen.gen01process" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系統</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 存檔鈕(AutoPostBack關閉):先作必填檢查再送出
        function SaveProcess(tag) { if (typeof (BelnerenScript) == 'undefined' || BelnerenScript.WebControls.OnSubmit()) __doPostBack('btn', tag); }
        // 子選單列的"...":子選單名稱的多語
        function OpenWindow(param) { window.open('setALLHandle.aspx?pt=lan&' + param, 'lan', 'width=600,height=400,resizable=yes'); }
        // 子選單的維護(SetMenuCode),關閉後按"重新整理"
        function OpenMenuCode() { window.open('SetMenuCode.aspx?pid=' + encodeURIComponent(document.getElementById('pid').value), 'menucode', 'width=600,height=400,resizable=yes'); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iMasterFormToolBar ID="btn" runat="server" Click="SaveProcess" />
        <belneren:iPanel ID="panel1" runat="server">
            <table class="form">
                <tr>
                    <td><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統代號" /></td>
                    <td><belneren:iTextBox ID="pid" runat="server" AllowNull="False" Title="系統代號" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral3" runat="server" Text="系統名稱" /></td>
                    <td><belneren:iTextBox ID="name" runat="server" />
                        <belneren:iShowDialog ID="ishow" runat="server" DialogUrl="setALLHandle.aspx">
                            <Parameters>
                                <belneren:iShowDialogParameter ParameterType="Const" ParameterHeader="pt" ParameterValue="lan" />
                                <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="pid" ParameterValue="pid" />
                                <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="titlekey" ParameterValue="titlekey" />
                            </Parameters>
                        </belneren:iShowDialog>
                        <belneren:iTextBox ID="titlekey" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral2" runat="server" Text="順序" /></td>
                    <td><belneren:iTextBox ID="porder" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral4" runat="server" Text="說明" /></td>
                    <td><belneren:iTextBox ID="memo" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td>
                </tr>
            </table>
            <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
                <belneren:iTextBox ID="code" runat="server" />
                <belneren:iTextBox ID="fname" runat="server" />
                <belneren:iTextBox ID="fporder" runat="server" />
                <belneren:iTextBox ID="ftitlekey" runat="server" />
            </belneren:iPanel>
            <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" />
            <asp:UpdatePanel ID="up1" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
                    <belneren:iEditGridView ID="DataGrid1" runat="server" AutoGenerateColumns="false" CssClass="datagrid">
                        <Columns>
                            <belneren:iBoundField DataValueField="code" HeaderText="code" />
                            <belneren:iBoundField DataValueField="fname" HeaderText="fname" />
                            <belneren:iBoundField DataValueField="fporder" HeaderText="fporder" />
                            <belneren:iBoundField DataValueField="ftitlekey" HeaderText="titlekey" />
                            <asp:TemplateField><ItemTemplate>&nbsp;</ItemTemplate></asp:TemplateField>
                        </Columns>
                    </belneren:iEditGridView>
                    <asp:Button ID="btnPost" runat="server" Text="重新整理" />
                </ContentTemplate>
            </asp:UpdatePanel>
            <a href="javascript:void(0)" onclick="OpenMenuCode()">子選單</a>
            <belneren:iButton ID="Btn1" runat="server" Text="新增程式" />
            <br />
            <belneren:iLiteral ID="ILiteral5" runat="server" Text="說明網頁" />
            <belneren:iHtmlEditor ID="hplink" runat="server" />
        </belneren:iPanel>
    </form>
</body>
</html>
