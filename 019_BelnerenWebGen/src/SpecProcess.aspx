<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecProcess.aspx.vb" Inherits="Belneren.Web.Gen.SpecProcess" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>應用流程</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server"></belneren:iMasterFormToolBar>
        <belneren:iPanel ID="panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程代號："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="pid" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral3" runat="server" Text="流程名稱："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="name" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral2" runat="server" Text="順序："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="porder" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral4" runat="server" Text="說明："></belneren:iLiteral></td>
                    <td><belneren:iTextBox ID="memo" runat="server" TextMode="MultiLine"></belneren:iTextBox></td>
                </tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
