<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.CheckSSO" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SSO</title>
</head>
<body>
    <%-- the single sign-on state of ?sys=&uid= (cookies, settings, store data, licences) --%>
    <form id="form1" runat="server">
    <asp:HyperLink ID="HyperLink1" runat="server" />
    <asp:Button ID="Button1" runat="server" Text="Logout" OnClick="Button1_Click" />
    <%-- also the SSO error page of the settings (SSO/ErrorPage): the code and message of a refused check --%>
    <div><%: Request.QueryString["code"] %> <%: Request.QueryString["msg"] %></div>
    </form>
</body>
</html>
