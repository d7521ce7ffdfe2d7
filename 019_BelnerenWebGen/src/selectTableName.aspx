<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="selectTableName.aspx.vb" Inherits="Belneren.Web.Gen.selectTableName" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>selectTableName</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        資料表 <belneren:iTextBox ID="queryName" runat="server" AutoPostBack="true" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
            <belneren:iListBox ID="tableName" runat="server" Rows="20" Width="250px" ondblclick="GenDialog.back(this.value)" />
        </ContentTemplate></asp:UpdatePanel>
        <input type="button" value="確定" onclick="GenDialog.back(document.getElementById('tableName').value)" />
    </form>
</body>
</html>
