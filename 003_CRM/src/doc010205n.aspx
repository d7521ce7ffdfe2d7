<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.doc010205n" %>
<form id="form1" runat="server"></form>
