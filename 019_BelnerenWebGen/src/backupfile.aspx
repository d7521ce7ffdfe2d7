<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="backupfile.aspx.vb" Inherits="Belneren.Web.Gen.backupfile" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>備份檔案</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <table cellspacing="1" cellpadding="3" border="0">
            <tr><td align="right">資料庫：</td><td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" /></td></tr>
        </table>
        <belneren:iDataGrid ID="IDataGrid1" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataTextField="rps" HeaderText="檔案" />
                <belneren:iBoundColumn DataTextField="ddate" HeaderText="時間" />
                <belneren:iBoundColumn DataTextField="ftype" HeaderText="類型" />
                <belneren:iBoundColumn DataTextField="Dir" HeaderText="資料夾" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
