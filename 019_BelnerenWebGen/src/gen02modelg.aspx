<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen02modelg.aspx.vb" Inherits="Belneren.Web.Gen.gen02modelg" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>統計表單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table class="form">
                <tr><td><belneren:iLiteral ID="ILiteral1" runat="server" Text="表單代號" /></td><td><belneren:iTextBox ID="gid" runat="server" AllowNull="False" Title="表單代號" /></td><td><belneren:iLiteral ID="ILiteral2" runat="server" Text="系統" /></td><td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" /><belneren:iTextBox ID="formtype" runat="server" style="display:none" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral3" runat="server" Text="程式" /></td><td><belneren:iDropDownList ID="pgid" runat="server" DataTextField="name" DataValueField="pgid" /></td><td>每頁筆數</td><td><belneren:iTextBoxNumeric ID="numonpage" runat="server" NumericType="ItemIsInt" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral7" runat="server" Text="資料表" /></td><td><belneren:iTextBox ID="tbname" runat="server" AutoPostBack="True" /><belneren:iTextBox ID="otbname" runat="server" style="display:none" /></td><td>查詢語法</td><td><belneren:iTextBox ID="qryfilter" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td></tr>
                <tr><td colspan="4"><belneren:iLiteral ID="ILiteral4" runat="server" Text="群組欄位" /><table><tr><td><belneren:iLiteral ID="ILiteral8" runat="server" Text="可選欄位" /><br /><belneren:iListBox ID="fid1" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td><td><input type="button" value="&gt;&gt;" onclick="GenFields.add('fid1','fid2','selectedValue1','DeletedID1')" /><br /><input type="button" value="&lt;&lt;" onclick="GenFields.remove('fid2','fid1','selectedValue1','DeletedID1')" /><input type="hidden" id="DeletedID1" runat="server" /><input type="hidden" id="selectedValue1" runat="server" /></td><td><belneren:iLiteral ID="ILiteral9" runat="server" Text="群組欄位" /><br /><belneren:iListBox ID="fid2" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td></tr></table></td></tr>
                <tr><td colspan="4"><belneren:iLiteral ID="ILiteral11" runat="server" Text="合計欄位" /><table><tr><td><belneren:iLiteral ID="ILiteral5" runat="server" Text="可選欄位" /><br /><belneren:iListBox ID="fid3" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td><td><input type="button" value="&gt;&gt;" onclick="GenFields.add('fid3','fid4','selectedValue2','DeletedID2')" /><br /><input type="button" value="&lt;&lt;" onclick="GenFields.remove('fid4','fid3','selectedValue2','DeletedID2')" /><input type="hidden" id="DeletedID2" runat="server" /><input type="hidden" id="selectedValue2" runat="server" /></td><td><belneren:iLiteral ID="ILiteral10" runat="server" Text="合計欄位" /><br /><belneren:iListBox ID="fid4" runat="server" SelectionMode="Multiple" Rows="10" DataTextField="fname" DataValueField="fid" /></td></tr></table></td></tr>
            </table>
        </belneren:iPanel>
        <belneren:iButton ID="btnSave" runat="server" Text="存檔" />
    </form>
</body>
</html>
