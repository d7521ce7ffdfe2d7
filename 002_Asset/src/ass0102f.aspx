<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.AssetFormPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0102f</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <tr><td class="title">meansid</td><td><belneren:iTextBox ID="meansid" runat="server" /></td></tr>
            <tr><td class="title">meansname</td><td><belneren:iTextBox ID="meansname" runat="server" /></td></tr>
            <tr><td class="title">classhid</td><td><belneren:iDropDownInput ID="classhid" runat="server" OnSelectedChange="classhid_OnSelectedChange" /></td></tr>
            <tr><td class="title">classmid</td><td><belneren:iDropDownInput ID="classmid" runat="server" OnSelectedChange="classmid_OnSelectedChange" /></td></tr>
            <tr><td class="title">classbid</td><td><belneren:iDropDownInput ID="classbid" runat="server" /></td></tr>
            <tr><td class="title">spec</td><td><belneren:iTextBox ID="spec" runat="server" /></td></tr>
            <tr><td class="title">codeuni</td><td><belneren:iDropDownInput ID="codeuni" runat="server" /></td></tr>
            <tr><td class="title">qty</td><td><belneren:iTextBoxNumeric ID="qty" runat="server" /></td></tr>
            <tr><td class="title">purchasedate</td><td><belneren:iTextBoxDate ID="purchasedate" runat="server" /></td></tr>
            <tr><td class="title">vendid</td><td><belneren:iDropDownInput ID="vendid" runat="server" /></td></tr>
            <tr><td class="title">codeasv</td><td><belneren:iDropDownList ID="codeasv" runat="server" /></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iDropDownInput ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">codeasw</td><td><belneren:iDropDownInput ID="codeasw" runat="server" /></td></tr>
            <tr><td class="title">codeasc</td><td><belneren:iDropDownInput ID="codeasc" runat="server" /></td></tr>
            <tr><td class="title">userid</td><td><belneren:iDropDownInput ID="userid" runat="server" /></td></tr>
            <tr><td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="iahid" runat="server" />
            <oish:iHtmlInputHidden ID="carid" runat="server" />
            <oish:iHtmlInputHidden ID="purchaseamt" runat="server" />
            <oish:iHtmlInputHidden ID="usefixed" runat="server" />
            <oish:iHtmlInputHidden ID="overmeasure" runat="server" />
            <oish:iHtmlInputHidden ID="perioddis" runat="server" />
            <oish:iHtmlInputHidden ID="cumulatedis" runat="server" />
            <oish:iHtmlInputHidden ID="netvalue" runat="server" />
            <oish:iHtmlInputHidden ID="improveval" runat="server" />
            <oish:iHtmlInputHidden ID="begdismonth" runat="server" />
            <oish:iHtmlInputHidden ID="enddismonth" runat="server" />
            <oish:iHtmlInputHidden ID="extendmonth" runat="server" />
            <oish:iHtmlInputHidden ID="begextend" runat="server" />
            <oish:iHtmlInputHidden ID="endextend" runat="server" />
            <oish:iHtmlInputHidden ID="periodext" runat="server" />
            <oish:iHtmlInputHidden ID="courseidc" runat="server" />
            <oish:iHtmlInputHidden ID="coursebidc" runat="server" />
            <oish:iHtmlInputHidden ID="courseidd" runat="server" />
            <oish:iHtmlInputHidden ID="coursebidd" runat="server" />
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
