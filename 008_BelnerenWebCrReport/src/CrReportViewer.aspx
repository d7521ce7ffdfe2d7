<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.CrReport.CrReportViewer" %>
<%@ Register TagPrefix="cr" Namespace="Belneren.Web.CrReport" Assembly="Belneren.Web.CrReport" %>
<%@ Register TagPrefix="CR" Namespace="CrystalDecisions.Web" Assembly="CrystalDecisions.Web" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CrReportViewer</title>
</head>
<body>
    <form id="Form1" runat="server">
    <cr:ToolBarCR ID="btn" runat="server" />
    <CR:CrystalReportViewer ID="CRV" runat="server" Visible="false" />
    </form>
</body>
</html>
