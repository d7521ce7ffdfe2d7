<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01_model.aspx.vb" Inherits="Belneren.Web.Gen.gen01model" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>程式模型</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="panel1" runat="server">
            <table class="form">
                <tr>
                    <td><belneren:iLiteral ID="ILiteral1" runat="server" Text="程式代號" /></td>
                    <td><belneren:iTextBox ID="pgid" runat="server" AllowNull="False" Title="程式代號" /></td>
                    <td><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式名稱" /></td>
                    <td><belneren:iTextBox ID="name" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral3" runat="server" Text="系統" /></td>
                    <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" AllowNull="False" Title="系統" /></td>
                    <td><belneren:iLiteral ID="ILiteral14" runat="server" Text="子選單" /></td>
                    <td><belneren:iDropDownList ID="apmenucode" runat="server" DataTextField="name" DataValueField="code" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral4" runat="server" Text="順序" /></td>
                    <td><belneren:iTextBox ID="porder" runat="server" /></td>
                    <td><belneren:iLiteral ID="Iliteral5" runat="server" Text="日期" /></td>
                    <td><belneren:iTextBoxDate ID="ddate" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="Iliteral6" runat="server" Text="頁面類型" /></td>
                    <td><belneren:iTextBox ID="codept" runat="server" AllowNull="False" Title="頁面類型" /></td>
                    <td><belneren:iLiteral ID="Iliteral7" runat="server" Text="應用類型" /></td>
                    <td><belneren:iDropDownList ID="codeap" runat="server" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral13" runat="server" Text="顯示於選單" /></td>
                    <td><belneren:iCheckBox ID="isdisplay" runat="server" Checked="true" /></td>
                    <td><belneren:iLiteral ID="Iliteral8" runat="server" Text="主檔" /></td>
                    <td><belneren:iTextBox ID="tbnamem" runat="server" /></td>
                </tr>
                <tr id="Tablebs" style="display:none">
                    <td><belneren:iLiteral ID="Iliteral9" runat="server" Text="明細檔" /></td>
                    <td><belneren:iTextBox ID="tbnames" runat="server" /><input type="hidden" id="oPid" runat="server" /></td>
                    <td><belneren:iLiteral ID="Iliteral10" runat="server" Text="刪除時刪除明細" /></td>
                    <td><belneren:iCheckBox ID="isDeleteBody" runat="server" /></td>
                </tr>
                <tr id="Tablebsa" style="display:none">
                    <td><belneren:iLiteral ID="ILiteral15" runat="server" Text="左側欄數" /></td>
                    <td><belneren:iTextBox ID="leftcols" runat="server" /></td>
                    <td colspan="2"><belneren:iCheckBox ID="loadaftersave" runat="server" Text="存檔後重新載入" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral11" runat="server" Text="權限" /></td>
                    <td colspan="3">
                        <belneren:iCheckBox ID="qrycheck" runat="server" Checked="true" Text="查詢" />
                        <belneren:iCheckBox ID="inscheck" runat="server" Checked="true" Text="新增" />
                        <belneren:iCheckBox ID="updcheck" runat="server" Checked="true" Text="修改" />
                        <belneren:iCheckBox ID="delcheck" runat="server" Checked="true" Text="刪除" />
                        <belneren:iCheckBox ID="rptcheck" runat="server" Checked="true" Text="列印" />
                        <belneren:iCheckBox ID="dinscheck" runat="server" Checked="true" Text="明細新增" />
                        <belneren:iCheckBox ID="dupdcheck" runat="server" Checked="true" Text="明細修改" />
                        <belneren:iCheckBox ID="ddelcheck" runat="server" Checked="true" Text="明細刪除" />
                    </td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral16" runat="server" Text="程式說明" /></td>
                    <td colspan="3"><belneren:iTextBox ID="pgmemo" runat="server" TextMode="MultiLine" Rows="3" Columns="60" />
                        <belneren:iTextBox ID="specpic" runat="server" style="display:none" /></td>
                </tr>
                <tr>
                    <td><belneren:iLiteral ID="ILiteral17" runat="server" Text="操作說明" /></td>
                    <td colspan="3"><belneren:iTextBox ID="playmemo" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td>
                </tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
