<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen02model.aspx.vb" Inherits="Belneren.Web.Gen.gen02model" %>
<%@ Register TagPrefix="uc1" TagName="btnbf" Src="../common/btnbf.ascx" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>程式模型</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="../common/common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:btnbf ID="btnhandle1" runat="server" />
        <belneren:iPanel ID="panel1" runat="server">
            <table class="form">
                <tr>
                    <td>程式代號</td>
                    <td><belneren:iTextBox ID="pgid" runat="server" AllowNull="False" Title="程式代號" /></td>
                    <td>程式名稱</td>
                    <td><belneren:iTextBox ID="name" runat="server" /></td>
                </tr>
                <tr>
                    <td>系統</td>
                    <td><belneren:iDropDownList ID="pid" runat="server" DataTextField="name" DataValueField="pid" /></td>
                    <td>日期</td>
                    <td><belneren:iTextBoxDate ID="ddate" runat="server" /></td>
                </tr>
                <tr>
                    <td>頁面類型</td>
                    <td><belneren:iTextBox ID="codept" runat="server" /></td>
                    <td>順序</td>
                    <td><belneren:iTextBox ID="porder" runat="server" /><input type="hidden" id="oPid" runat="server" /></td>
                </tr>
                <tr>
                    <td>應用類型</td>
                    <td><belneren:iTextBox ID="codeap" runat="server" Text="01" /></td>
                    <td>主檔</td>
                    <td><belneren:iTextBox ID="tbnamem" runat="server" /></td>
                </tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
