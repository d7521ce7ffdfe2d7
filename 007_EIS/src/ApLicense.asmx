<%@ WebService Language="C#" CodeBehind="ApLicense.asmx.cs" Class="EIS.ApLicense" %>
