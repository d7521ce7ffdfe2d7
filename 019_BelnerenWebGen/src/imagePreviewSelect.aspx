<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="imagePreviewSelect.aspx.vb" Inherits="Belneren.Web.Gen.imagePreviewSelect" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>imagePreviewSelect</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <img src="<%= srcf %>" alt="" <%= style %> /> <%= downloadfile %><br />
        <input type="file" id="File1" runat="server" />
        <asp:Button ID="UploadBtn" runat="server" />
    </form>
</body>
</html>
