<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="genw_modelg1g.aspx.vb" Inherits="Belneren.Web.Gen.genw_modelg1g" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>程序产生向导</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <b>第三步：设定画面</b>
        <belneren:iTable ID="MenuTable" runat="server" BorderWidth="0"></belneren:iTable>
        <asp:Button ID="Btn1" runat="server" Text="下一步"></asp:Button>
    </form>
</body>
</html>
