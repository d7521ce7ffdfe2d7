Imports Belneren.Web.DataAccess
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Lists one gid's fields in a repeater, sorted by porder. On first load the query-string gid is
''' resolved to its pgid and form type, the form type is adjusted by the page's codept, and the
''' table name is set to apfield. These values are kept in controls so that QueryAction can rebuild
''' the filter when the checkbox changes on a postback.
''' </summary>
Public Class setJavascriptAll
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            gid.Text = Request.QueryString("gid")
            pgid.Text = ModularService.GetPgid(gid.Text)
            formtype.Text = ModularService.GetFormType(gid.Text)
            Dim codept As String = ModularService.GetApModel(pgid.Text)("codept")

            ' The base form type is remapped by page type; codept "03" is checked last and always
            ' wins.
            If (codept = "12" Or codept = "20" Or codept = "17") And formtype.Text = "bg" Then
                formtype.Text = "bgm"
            End If
            If codept = "19" And formtype.Text = "g" Then
                formtype.Text = "gm"
            End If
            If codept = "03" Then
                formtype.Text = "bc"
            End If
            tbname.Text = "apfield"

            ' This runs only on first load; later postbacks reuse the values already held in the
            ' controls.
            QueryAction()
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        QueryAction()
    End Sub

    Private Sub QueryAction()
        ' Fields with codeft 16 are always left out.
        Dim where As String = "gid='" & FilterLiteral(gid.Text) & "' and codeft<>'16'"
        ' When checked, only fields with a non-empty validation message are listed.
        If CheckBox1.Checked Then
            where += " and msgval<>''"
        End If
        Dim dv As DataView = iXmlProvider.GetDataView(tbname.Text, where, "porder asc")
        Repeater1.DataSource = dv
        Repeater1.DataBind()
        dv.Dispose()
    End Sub

    Private Shared Function FilterLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        ' Doubling single quotes keeps a gid such as O'Neil inside the quoted where-clause literal
        ' as O''Neil.
        Return value.Replace("'", "''")
    End Function

End Class
