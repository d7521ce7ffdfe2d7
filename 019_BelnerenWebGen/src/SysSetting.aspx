<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SysSetting.aspx.vb" Inherits="Belneren.Web.Gen.SysSetting1" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系統設定</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="generate_batch" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr><td colspan="2"><b>web.config</b></td></tr>
            <tr><td align="right">資料庫類型：</td><td>
                <belneren:iDropDownList ID="DataBaseType" runat="server">
                    <asp:ListItem Value="sqlserver" Text="SQL Server" />
                    <asp:ListItem Value="oracle" Text="Oracle" />
                    <asp:ListItem Value="mysql" Text="MySQL" />
                    <asp:ListItem Value="pgsql" Text="PostgreSQL" />
                    <asp:ListItem Value="as400" Text="AS400" />
                    <asp:ListItem Value="oledb" Text="OLE DB" />
                </belneren:iDropDownList></td></tr>
            <tr><td align="right">連線字串：</td><td><belneren:iTextBox ID="ConnectString" runat="server" Width="480px" /></td></tr>
            <tr><td align="right">預設桌面：</td><td><belneren:iTextBox ID="DefaultDeskTop" runat="server" Width="300px" /></td></tr>
            <tr><td align="right">說明網址：</td><td><belneren:iTextBox ID="HelpUrl" runat="server" Width="300px" /></td></tr>
            <tr><td align="right">產生程式語言：</td><td>
                <belneren:iDropDownList ID="UseLanguage" runat="server">
                    <asp:ListItem Value="vb" Text="VB" />
                    <asp:ListItem Value="cs" Text="C#" />
                </belneren:iDropDownList></td></tr>
            <tr><td colspan="2"><b>SystemSettings</b></td></tr>
            <tr><td align="right">系統全名：</td><td><belneren:iTextBox ID="LongName" runat="server" Width="300px" /></td></tr>
            <tr><td align="right">系統簡稱：</td><td><belneren:iTextBox ID="ShortName" runat="server" /></td></tr>
            <tr><td align="right">入口：</td><td><belneren:iTextBox ID="EIP" runat="server" /></td></tr>
            <tr><td align="right">使用者欄位：</td><td><belneren:iTextBox ID="UserField" runat="server" /></td></tr>
            <tr><td align="right">公司欄位：</td><td><belneren:iTextBox ID="CompField" runat="server" /></td></tr>
            <tr><td align="right">群組欄位：</td><td><belneren:iTextBox ID="GroupField" runat="server" /></td></tr>
            <tr><td align="right">單一登入：</td><td><belneren:iCheckBox ID="SingleUserLogin" runat="server" /></td></tr>
            <tr><td align="right">Cookie 逾時(分)：</td><td><belneren:iTextBoxNumeric ID="CookiesTimeOut" runat="server" NumericType="ItemIsInt" /></td></tr>
            <tr><td align="right">標誌：</td><td><asp:Image ID="Image1" runat="server" ImageUrl="~/images/DefaultLogo.gif" /> <asp:FileUpload ID="FileUpload1" runat="server" /> <asp:Button ID="UpLoadBtn" runat="server" Text="上傳" /></td></tr>
        </table>
    </form>
</body>
</html>
