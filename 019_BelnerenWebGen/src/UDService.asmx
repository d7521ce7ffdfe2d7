<%@ WebService Language="C#" CodeBehind="UDService.asmx.vb" Class="Belneren.Web.Gen.treeviewservice" %>
