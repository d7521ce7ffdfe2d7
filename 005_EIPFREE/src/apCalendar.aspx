<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.apCalendar" %>
<%@ Register TagPrefix="belneren" Namespace="Belneren.Web.UI.WebControls" Assembly="Belneren.Web" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Calendar</title>
    <link href="eipfree.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <%-- the calendar of the chosen user (apsalecalendar) --%>
            <belneren:iDropDownList ID="userid" runat="server" DataTextField="uname" DataValueField="userid" AutoPostBack="true" OnSelectedIndexChanged="userid_SelectedIndexChanged" />
            <asp:Button ID="RefreshBtn" runat="server" Text="..." OnClick="RefreshBtn_Click" />
            <asp:Calendar ID="Calendar1" runat="server" CssClass="calendar" Width="100%" OnDayRender="Calendar1_DayRender" />
            <div id="daytitles"></div>
        </ContentTemplate>
    </asp:UpdatePanel>
    <script type="text/javascript">
        // A day shows the titles of its entries (the cell's tooltip) below the calendar.
        function openDoc(ddate) {
            var box = document.getElementById('daytitles');
            var cell = window.event ? (window.event.currentTarget || window.event.srcElement) : null;
            box.innerHTML = '';
            box.appendChild(document.createTextNode(ddate + ' ' + (cell && cell.title ? cell.title : '')));
        }
    </script>
    </form>
</body>
</html>
