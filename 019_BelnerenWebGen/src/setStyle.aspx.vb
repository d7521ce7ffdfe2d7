Imports Belneren.Web.DataAccess
Imports System.Web.Services
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports System.Web.Script.Services
Imports System.Web.UI

Partial Public Class setStyle
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shows the styleStr request value in styleText on every load.
    ''' </summary>
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        styleText.iValue = Request("styleStr")
    End Sub

    ''' <summary>
    ''' Looks up one runtime record of tbName by fid and gid, under the pgid that ModularService
    ''' derives from gid, and returns its fieldName column. A missing record or a DBNull value
    ''' returns an empty string.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function getValue(ByVal gid As String, _
                              ByVal fid As String, _
                              ByVal fieldName As String, _
                              ByVal tbName As String) As String
        Dim dr As DataRow = iXmlProvider.SelectSingleRecordRunTime(tbName, ModularService.GetPgid(gid), New Object() {fid, gid})
        If dr Is Nothing Then Return ""
        Dim styleStr As String = IIf(IsDBNull(dr(fieldName)), "", dr(fieldName))
        dr = Nothing
        Return styleStr
    End Function
End Class
