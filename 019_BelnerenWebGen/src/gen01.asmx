<%@ WebService Language="C#" CodeBehind="gen01.asmx.vb" Class="Belneren.Web.Gen.gen01m" %>
