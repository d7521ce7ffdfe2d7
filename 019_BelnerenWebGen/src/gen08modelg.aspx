<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen08modelg.aspx.vb" Inherits="Belneren.Web.Gen.gen08modelg" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>批次表單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table class="form">
                <tr><td><belneren:iLiteral ID="ILiteral1" runat="server" Text="表單代號" /></td><td><belneren:iTextBox ID="gid" runat="server" AllowNull="False" Title="表單代號" /></td><td><belneren:iLiteral ID="ILiteral2" runat="server" Text="系統" /></td><td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" /><belneren:iTextBox ID="formtype" runat="server" style="display:none" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral3" runat="server" Text="程式" /></td><td><asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pgid" /></ContentTemplate></asp:UpdatePanel></td><td><belneren:iLiteral ID="ILiteral13" runat="server" Text="報表樣式" /></td><td><belneren:iDropDownList ID="ReportStyle" runat="server"><asp:ListItem Value="01">表格</asp:ListItem><asp:ListItem Value="02">清單</asp:ListItem></belneren:iDropDownList></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral14" runat="server" Text="傳真" /></td><td><belneren:iCheckBox ID="isfax" runat="server" /></td><td><belneren:iLiteral ID="ILiteral5" runat="server" Text="上層頁面" /></td><td><asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional"><ContentTemplate><belneren:iDropDownList ID="parentpage" runat="server" DataTextField="gid" DataValueField="gid" /></ContentTemplate></asp:UpdatePanel></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral16" runat="server" Text="逾時(秒)" /></td><td><belneren:iTextBoxNumeric ID="TimeOut" runat="server" NumericType="ItemIsInt" /></td><td><belneren:iLiteral ID="ILiteral15" runat="server" Text="每頁筆數" /></td><td><belneren:iTextBoxNumeric ID="numonpage" runat="server" NumericType="ItemIsInt" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral17" runat="server" Text="說明" /></td><td><belneren:iTextBox ID="document" runat="server" /></td><td><belneren:iLiteral ID="ILiteral18" runat="server" Text="標題對齊" /></td><td><belneren:iRadioButtonList ID="mtalign" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="1">左</asp:ListItem><asp:ListItem Value="2">中</asp:ListItem><asp:ListItem Value="3">右</asp:ListItem></belneren:iRadioButtonList></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral6" runat="server" Text="功能" /></td><td><belneren:iCheckBox ID="isquery" runat="server" Text="查詢" /><belneren:iCheckBox ID="isrpt" runat="server" Text="列印" /><belneren:iCheckBox ID="isupd" runat="server" Text="修改" /></td><td><belneren:iLiteral ID="ILiteral10" runat="server" Text="執行語法" /></td><td><belneren:iTextBox ID="insertsql" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral11" runat="server" Text="刪除語法" /></td><td><belneren:iTextBox ID="deletesql" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td><td><belneren:iLiteral ID="ILiteral12" runat="server" Text="查詢語法" /></td><td><belneren:iTextBox ID="qryfilter" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral7" runat="server" Text="資料表" /></td><td><belneren:iTextBox ID="tbname" runat="server" /><belneren:iTextBox ID="otbname" runat="server" style="display:none" /></td><td>所有欄位</td><td><belneren:iTextBox ID="allfields" runat="server" /><belneren:iTextBox ID="allfieldstype" runat="server" style="display:none" /><asp:Button ID="setAllFields" runat="server" Text="取得欄位" /></td></tr>
                <tr><td colspan="4"><belneren:iLiteral ID="ILiteral4" runat="server" Text="欄位" /><table><tr><td><belneren:iLiteral ID="ILiteral8" runat="server" Text="可選欄位" /><br /><belneren:iListBox ID="fid1" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td><td><input type="button" value="&gt;&gt;" onclick="GenFields.add('fid1','fid2','selectedValue1','DeletedID1')" /><br /><input type="button" value="&lt;&lt;" onclick="GenFields.remove('fid2','fid1','selectedValue1','DeletedID1')" /><input type="hidden" id="DeletedID1" runat="server" /><input type="hidden" id="selectedValue1" runat="server" /></td><td><belneren:iLiteral ID="ILiteral9" runat="server" Text="表單欄位" /><br /><belneren:iListBox ID="fid2" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td></tr></table></td></tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
