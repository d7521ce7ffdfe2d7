<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen05modelg.aspx.vb" Inherits="Belneren.Web.Gen.gen05modelg" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>表單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table class="form">
                <tr><td><belneren:iLiteral ID="Iliteral3" runat="server" Text="表單代號" /></td><td><belneren:iTextBox ID="gid" runat="server" AllowNull="False" Title="表單代號" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統" /></td><td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" />
                    <belneren:iTextBox ID="formtype" runat="server" style="display:none" /></td></tr>
                <tr><td><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式" /></td><td><belneren:iDropDownList ID="pgid" runat="server" DataTextField="name" DataValueField="pgid" /></td></tr>
                <tr><td>每頁筆數</td><td><belneren:iTextBoxNumeric ID="numonpage" runat="server" NumericType="ItemIsInt" /></td></tr>
                <tr><td>查詢語法</td><td><belneren:iTextBox ID="qryfilter" runat="server" TextMode="MultiLine" Rows="4" Columns="60" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral6" runat="server" Text="功能" /></td><td>
                    <belneren:iCheckBox ID="isquery" runat="server" Text="查詢" />
                    <belneren:iCheckBox ID="isrpt" runat="server" Text="列印" />
                    <belneren:iCheckBox ID="isexcel" runat="server" Text="匯出" /></td></tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
