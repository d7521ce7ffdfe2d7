<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.QueryHandle" %>
