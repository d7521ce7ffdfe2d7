<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="genw_fieldg3.aspx.vb" Inherits="Belneren.Web.Gen.genw_fieldg3" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>程序产生向导</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <b>第四步：设定字段，产生程序</b>
        <belneren:iTable ID="MenuTable" runat="server" BorderWidth="0"></belneren:iTable>
        <asp:ImageButton ID="Imagebutton1" runat="server" ImageUrl="../common/images/sub2/but-Execute.gif" AlternateText="产生程序" />
        <div id="iscoverDiv" style="display:none">页面已存在，重新产生：<belneren:iImageButton ID="btnrun" runat="server" ImageUrl="../common/images/sub2/but-Execute.gif" /></div>
        <asp:Label ID="GeneratePageLabel" runat="server"></asp:Label>
        <a href="<%= HttpUtility.HtmlAttributeEncode(returnurl) %>" target="_parent">返回</a>
    </form>
</body>
</html>
