<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0201bf.aspx.vb" Inherits="Belneren.Web.Gen.GEN0201bf" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>說明文字</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data">
        <belneren:iDetailFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral17" runat="server" Text="順序：" /></td>
                    <td><belneren:iTextBox ID="porder" runat="server" /> <belneren:iTextBox ID="pgid2" runat="server" ReadOnly="true" /> <belneren:iTextBox ID="bodyno" runat="server" ReadOnly="true" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="類別：" /></td>
                    <td><belneren:iDropDownList ID="codetype" runat="server" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral2" runat="server" Text="說明：" /></td>
                    <td><belneren:iHtmlEditor ID="memo" runat="server" Width="480px" Height="160px" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral3" runat="server" Text="圖片：" /></td>
                    <td><belneren:iTextBox ID="imagepath" runat="server" ReadOnly="true" /> <input id="FileUpload" type="file" runat="server" />
                        <belneren:iButton ID="UploadBtn" runat="server" Text="上傳" /> <belneren:iButton ID="DeleteBtn" runat="server" Text="刪除圖片" /></td>
                </tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
