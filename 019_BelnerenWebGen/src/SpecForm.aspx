<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecForm.aspx.vb" Inherits="Belneren.Web.Gen.SpecForm" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>規格程式</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        var ParentPage_NPG = '';
        // 選擇欄位(SpecSelectFields)或虛擬資料表(SpecTablef),經 SpecHandle 開啟
        function SelectFields(formtype) {
            window.open('SpecHandle.aspx?gid=' + encodeURIComponent(document.getElementById('pgid').value + formtype));
        }
        function OpenTable(id) {
            window.open('SpecHandle.aspx?mode=table&tbid=' + encodeURIComponent(document.getElementById(id).value));
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
        <belneren:iMasterFormToolBar ID="btn" runat="server"></belneren:iMasterFormToolBar>
        <belneren:iPanel ID="panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="程式代號："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="pgid" runat="server"></belneren:iTextBox></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式名稱："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="name" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral3" runat="server" Text="流程："></belneren:iLiteral></td>
                    <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid"></belneren:iDropDownList></td>
                    <td align="right"><belneren:iLiteral ID="ILiteral14" runat="server" Text="作業模組："></belneren:iLiteral></td>
                    <td>
                        <asp:UpdatePanel ID="UpdatePanel5" runat="server">
                            <ContentTemplate><belneren:iDropDownList ID="apmenucode" runat="server" DataTextField="name" DataValueField="code"></belneren:iDropDownList></ContentTemplate>
                            <Triggers><asp:AsyncPostBackTrigger ControlID="pid" /></Triggers>
                        </asp:UpdatePanel>
                    </td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral6" runat="server" Text="畫面結構："></belneren:iLiteral></td>
                    <td><belneren:iDropDownList ID="codept" runat="server" DataTextField="name" DataValueField="code"></belneren:iDropDownList></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral4" runat="server" Text="順序："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="porder" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral8" runat="server" Text="主檔："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="tbnamem" runat="server"></belneren:iTextBox> <input type="button" value="..." onclick="OpenTable('tbnamem')" /></td>
                    <td align="right"><belneren:iLiteral ID="Iliteral9" runat="server" Text="明細檔："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="tbnames" runat="server"></belneren:iTextBox> <input type="button" value="..." onclick="OpenTable('tbnames')" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral5" runat="server" Text="日期："></belneren:iLiteral></td>
                    <td><belneren:iTextBoxDate ID="ddate" runat="server"></belneren:iTextBoxDate></td>
                    <td align="right">顯示 / 應用類型：</td>
                    <td><belneren:iTextBox ID="isdisplay" runat="server" Text="1" Width="30px"></belneren:iTextBox> <belneren:iTextBox ID="codeap" runat="server" Text="01" Width="30px"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral16" runat="server" Text="說明："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="pgmemo" runat="server" TextMode="MultiLine"></belneren:iTextBox></td>
                    <td align="right">規格圖：</td>
                    <td><belneren:iTextBox ID="specpic" runat="server"></belneren:iTextBox></td>
                </tr>
            </table>
            <input type="hidden" id="oPid" runat="server" />
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server" style="display:none">
            <belneren:iTextBox ID="fname" runat="server"></belneren:iTextBox>
            <belneren:iDropDownList ID="fieldtype" runat="server"></belneren:iDropDownList>
            <belneren:iDropDownList ID="codeft" runat="server"></belneren:iDropDownList>
            <belneren:iDropDownList ID="codedf" runat="server"></belneren:iDropDownList>
            <belneren:iDropDownList ID="grouptype" runat="server"></belneren:iDropDownList>
            <belneren:iTextBox ID="memo" runat="server"></belneren:iTextBox>
        </belneren:iPanel>
        <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server" style="display:none"></belneren:iPanel>
        <div>
            <b>主檔清單</b>
            <asp:Button ID="MasterGridQuery" runat="server" Text="查詢"></asp:Button>
            <input type="button" value="選擇欄位" onclick="SelectFields('g')" />
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <belneren:iEditGridView ID="MasterGridView" runat="server" AutoGenerateColumns="false" TableName="apfield">
                        <Columns>
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codeftname" HeaderText="控件" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fieldtype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isquery" HeaderText="查詢" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isdisable" HeaderText="唯讀" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="porder" HeaderText="順序" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codedfname" HeaderText="預設" ControlType="Label" />
                        <belneren:iBoundField DataValueField="allownull" HeaderText="可空" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="memo" HeaderText="說明" ControlType="TextBox" />
                        </Columns>
                    </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <div>
            <b>主檔表單</b>
            <asp:Button ID="MasterFormQuery" runat="server" Text="查詢"></asp:Button>
            <input type="button" value="選擇欄位" onclick="SelectFields('f')" />
            <asp:UpdatePanel ID="UpdatePanel2" runat="server">
                <ContentTemplate>
                    <belneren:iEditGridView ID="MasterFormView" runat="server" AutoGenerateColumns="false" TableName="apfield">
                        <Columns>
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codeftname" HeaderText="控件" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fieldtype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isquery" HeaderText="查詢" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isdisable" HeaderText="唯讀" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="porder" HeaderText="順序" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codedfname" HeaderText="預設" ControlType="Label" />
                        <belneren:iBoundField DataValueField="allownull" HeaderText="可空" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="memo" HeaderText="說明" ControlType="TextBox" />
                        </Columns>
                    </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <div id="Tablebs" style="display:none">
            <b>明細清單</b>
            <asp:Button ID="DetailGridQuery" runat="server" Text="查詢"></asp:Button>
            <input type="button" value="選擇欄位" onclick="SelectFields('bg')" />
            <asp:UpdatePanel ID="UpdatePanel3" runat="server">
                <ContentTemplate>
                    <belneren:iEditGridView ID="DetailGridView" runat="server" AutoGenerateColumns="false" TableName="apfield">
                        <Columns>
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codeftname" HeaderText="控件" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fieldtype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isquery" HeaderText="查詢" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isdisable" HeaderText="唯讀" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="porder" HeaderText="順序" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codedfname" HeaderText="預設" ControlType="Label" />
                        <belneren:iBoundField DataValueField="allownull" HeaderText="可空" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="memo" HeaderText="說明" ControlType="TextBox" />
                        </Columns>
                    </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <div id="Tablebsa" style="display:none">
            <b>明細表單</b>
            <asp:Button ID="DetailFormQuery" runat="server" Text="查詢"></asp:Button>
            <input type="button" value="選擇欄位" onclick="SelectFields('bf')" />
            <asp:UpdatePanel ID="UpdatePanel4" runat="server">
                <ContentTemplate>
                    <belneren:iEditGridView ID="DetailFormView" runat="server" AutoGenerateColumns="false" TableName="apfield">
                        <Columns>
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codeftname" HeaderText="控件" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fieldtype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isquery" HeaderText="查詢" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isdisable" HeaderText="唯讀" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="porder" HeaderText="順序" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codedfname" HeaderText="預設" ControlType="Label" />
                        <belneren:iBoundField DataValueField="allownull" HeaderText="可空" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="memo" HeaderText="說明" ControlType="TextBox" />
                        </Columns>
                    </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <div>
            <b>報表條件</b>
            <asp:Button ID="ReportQueryQuery" runat="server" Text="查詢"></asp:Button>
            <input type="button" value="選擇欄位" onclick="SelectFields('')" />
            <asp:UpdatePanel ID="UpdatePanel6" runat="server">
                <ContentTemplate>
                    <belneren:iEditGridView ID="ReportQueryView" runat="server" AutoGenerateColumns="false" TableName="apfield">
                        <Columns>
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codeftname" HeaderText="控件" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fieldtype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isquery" HeaderText="查詢" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isdisable" HeaderText="唯讀" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="porder" HeaderText="順序" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codedfname" HeaderText="預設" ControlType="Label" />
                        <belneren:iBoundField DataValueField="allownull" HeaderText="可空" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="memo" HeaderText="說明" ControlType="TextBox" />
                        </Columns>
                    </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <div>
            <b>報表內容</b>
            <asp:Button ID="ReportContentQuery" runat="server" Text="查詢"></asp:Button>
            <input type="button" value="選擇欄位" onclick="SelectFields('')" />
            <asp:UpdatePanel ID="UpdatePanel7" runat="server">
                <ContentTemplate>
                    <belneren:iEditGridView ID="ReportContentView" runat="server" AutoGenerateColumns="false" TableName="apfield">
                        <Columns>
                        <belneren:iBoundField DataValueField="fid" HeaderText="欄位" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fname" HeaderText="名稱" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codeftname" HeaderText="控件" ControlType="Label" />
                        <belneren:iBoundField DataValueField="fieldtype" HeaderText="類型" ControlType="DropDownList" />
                        <belneren:iBoundField DataValueField="isdisplay" HeaderText="顯示" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isquery" HeaderText="查詢" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="isdisable" HeaderText="唯讀" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="porder" HeaderText="順序" ControlType="TextBox" />
                        <belneren:iBoundField DataValueField="codedfname" HeaderText="預設" ControlType="Label" />
                        <belneren:iBoundField DataValueField="allownull" HeaderText="可空" ControlType="CheckBox" />
                        <belneren:iBoundField DataValueField="memo" HeaderText="說明" ControlType="TextBox" />
                        </Columns>
                    </belneren:iEditGridView>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <belneren:iTextBox ID="PostTag" runat="server" style="display:none"></belneren:iTextBox>
    </form>
</body>
</html>
