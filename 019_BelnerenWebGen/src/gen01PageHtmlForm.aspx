<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01PageHtmlForm.aspx.vb" Inherits="Belneren.Web.Gen.gen01PageHtmlForm" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>gen01PageHtmlForm</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="document" runat="server" TextMode="MultiLine" Rows="25" Width="95%" /><br />
        <asp:Button ID="btnSave" runat="server" Text="存檔" />
    </form>
</body>
</html>
