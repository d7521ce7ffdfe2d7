<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Help.Conten" %>
