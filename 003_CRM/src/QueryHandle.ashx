<%@ WebHandler Language="C#" Class="CRM.QueryHandle" %>
