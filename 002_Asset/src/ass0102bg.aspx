<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.MeansDetailGridPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0102bg</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sDetailGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <oish:iHtmlInputHidden ID="compid" runat="server" />
    <oish:iHtmlInputHidden ID="meansid" runat="server" />
    <div style="display:none">
        <belneren:iTextBox ID="bodyno" runat="server" />
        <belneren:iDropDownList ID="deptid" runat="server" />
        <belneren:iDropDownInput ID="codeasw" runat="server" />
        <belneren:iDropDownInput ID="codeasc" runat="server" />
        <belneren:iDropDownInput ID="userid" runat="server" />
    </div>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="ass0102bf.aspx?{0}" DataTextField="bodyno" HeaderText="bodyno" Target="bodyform" />
            <belneren:iBoundColumn DataTextField="dept_name" HeaderText="dept_name" />
            <belneren:iBoundColumn DataTextField="apcodeb_othername" HeaderText="apcodeb_othername" />
            <belneren:iBoundColumn DataTextField="u1_othername" HeaderText="u1_othername" />
            <belneren:iBoundColumn DataTextField="apuser_uname" HeaderText="apuser_uname" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
