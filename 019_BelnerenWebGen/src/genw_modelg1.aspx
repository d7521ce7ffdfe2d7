<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="genw_modelg1.aspx.vb" Inherits="Belneren.Web.Gen.genw_modelg1" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>程序产生向导</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <table cellspacing="0" cellpadding="0" border="0" width="100%">
        <tr>
            <td valign="top" style="width:240px"><iframe name="leftw" id="leftw" src="genw_modelg1g.aspx?<%= HttpUtility.HtmlAttributeEncode(Request.QueryString.ToString()) %>" style="width:240px;height:560px;border:0"></iframe></td>
            <td valign="top"><iframe name="rightw" id="rightw" src="about:blank" style="width:100%;height:560px;border:0"></iframe></td>
        </tr>
    </table>
</body>
</html>
