' Exposes a web method that script can call to resolve a relative path on the server. It maps the
' path to an absolute one and opens a DirectoryInfo on it. What it returns is still the request
' value exactly as given.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.IO
Imports Belneren.Web.DataAccess.QueryView
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility



<WebService(Namespace:="http://tempuri.org/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
<System.Web.Script.Services.ScriptService()> _
Public Class treeviewservice
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    <System.Web.Script.Services.ScriptMethod()> _
    Public Function getServerResponse(ByVal requestValue As String) As String
        ' The relative path sent by the caller is also the value finally returned.
        Dim getChildPath As String = requestValue '这个是相对的地址

        '通过方法Server.MapPath()获得绝对路径.  
        Dim getParentPath As String = Server.MapPath(requestValue)

        ' The directory object is built from the mapped path, but its contents do not affect the
        ' result.
        Dim di_parent As New DirectoryInfo(Server.MapPath(requestValue))
        getChildPath = requestValue
        Return getChildPath
    End Function


End Class
