<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.UploadFile" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>UploadFile</title>
    <base target="_self" />
</head>
<body>
    <form id="Upload_Form" runat="server" enctype="multipart/form-data">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <input id="m_file" type="file" runat="server" />
    <input type="button" value="上傳" onclick="document.getElementById('UpBtn').click()" />
    <asp:Button ID="UpBtn" runat="server" Text="上傳" OnClick="UpBtn_Click" />
    </form>
</body>
</html>
