<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.act010220bg" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>act010220bg</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sDetailGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="act010220bf.aspx?{0}" DataTextField="yymm" HeaderText="yymm" Target="bodyform" />
            <belneren:iBoundColumn DataTextField="deptid" HeaderText="deptid" />
            <belneren:iBoundColumn DataTextField="dept_name" HeaderText="dept_name" />
            <belneren:iBoundColumn DataTextField="deval" HeaderText="deval" />
            <belneren:iBoundColumn DataTextField="crval" HeaderText="crval" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
