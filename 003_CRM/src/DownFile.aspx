<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.DownFile" %>
<form id="form1" runat="server"></form>
