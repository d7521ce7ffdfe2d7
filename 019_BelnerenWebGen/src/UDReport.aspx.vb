' On the first request, reads the report schema id from the query string and keeps it in view
' state, then fills two panels and a field grid from runtime queries keyed by the program id
' derived from it.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls

Public Class UDReport
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' 得到所在的报表主档的gid。
    ''' </summary>
    Public Property DataSchema() As String
        Get
            Return CStr(ViewState("_DataSchema"))
        End Get
        Set(ByVal value As String)
            ViewState("_DataSchema") = value
        End Set
    End Property
    Public ReadOnly Property Programid() As String
        Get
            ' Not cached, so each read calls GetPgid again.
            Return ModularService.GetPgid(DataSchema)
        End Get
    End Property
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks depend on view state to keep DataSchema and the bound controls.
        If Not IsPostBack Then
            DataSchema = Request.QueryString("DataSchema")
            Dim temp As DataView
            Dim np As New System.Collections.Specialized.NameValueCollection
            np.Add("pgid", Programid)

            iXmlProcess.db_Query_RunTime(Me.IPanel1, Programid, "apmodel", np)

            ' Cleared so the second query receives only gid, not pgid.
            np.Clear()
            np.Add("gid", DataSchema)
            iXmlProcess.db_Query_RunTime(Me.IPanel2, Programid, "apmodelg", np)

            np = Nothing
            ' Single quotes are doubled so a'b becomes a''b inside the gid literal; displayed
            ' fields sort first, then by porder.
            temp = iXmlProvider.GetDataViewRuntime("apfield", Programid, "gid='" + Replace(DataSchema, "'", "''") + "'", "isdisplay desc,porder asc")

            ReportContentView.DataSource = temp
            ReportContentView.DataBind()

            temp.Dispose()

        End If


    End Sub

End Class
