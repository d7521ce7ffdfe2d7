<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="FileUpload.aspx.vb" Inherits="Belneren.Web.Gen.FileUpload" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>上傳檔案</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <input type="file" name="file1" /><br />
        <input type="file" name="file2" /><br />
        <input type="file" name="file3" /><br />
        <asp:Button ID="btn" runat="server" Text="上傳" />
    </form>
</body>
</html>
