<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.EisUploadFile" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Upload</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <%-- a product image of the store (?storeid=): saved with its _small and _large copies under ProductImages/<storeid>/ --%>
    <form id="Upload_Form" runat="server" enctype="multipart/form-data">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <script type="text/javascript">var MyObject = [];</script>
    <div class="desk">
        <input id="m_file" type="file" runat="server" />
        <asp:Button ID="UpBtn" runat="server" Text="Upload" OnClick="UpBtn_Click" />
        <div><asp:Literal ID="Literal1" runat="server" /></div>
    </div>
    </form>
</body>
</html>
