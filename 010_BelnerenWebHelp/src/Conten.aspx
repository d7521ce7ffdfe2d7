<%@ Page Language="C#" AutoEventWireup="true" Inherits="Belneren.Web.Help.Conten" %>
