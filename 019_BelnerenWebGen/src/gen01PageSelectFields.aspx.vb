Imports System
Imports System.Web
Imports System.Web.UI
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports System.Data


Partial Class gen01PageSelectFields
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' Grid columns 1 to 4 get their headers from message resources.
            GridView1.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
            GridView1.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
            GridView1.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_colspan")
            GridView1.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")

            btnCheck.Text = iMessage.GetString("filter_all")
            ' The query values are stored in these controls, and QueryAction reads them from the
            ' controls rather than from the query string.
            gid.iValue = Request.QueryString("gid")
            tabid.iValue = Request.QueryString("tabid")
            tabtitle.iValue = Request.QueryString("tabtitle")
            tabnum.iValue = Request.QueryString("colspan")

            Dim dr As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(gid.iValue), gid.iValue)
            Dim ReportStyle As String = IIf(IsDBNull(dr("ReportStyle")), "0", dr("ReportStyle"))
            ' The box starts checked when the model's style is "0", null or empty.
            btnCheck.Checked = (ReportStyle = "0") Or (ReportStyle = "")

            QueryAction()
        End If
    End Sub

    ''' <summary>
    ''' Toggling the box rebuilds the grid with the other filter.
    ''' </summary>
    Private Sub btnCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheck.CheckedChanged
        QueryAction()
    End Sub

    Private Sub QueryAction()
        Dim pgid As String = ModularService.GetPgid(gid.iValue)
        Dim filter As String
        Dim tabdrs() As DataRow
        ' Builds a quoted, comma-separated list of this gid's tab ids, for example 'a','b', to use
        ' in the "not in" clause below.
        tabdrs = iXmlProvider.SelectRecords("apmodelgtab", "gid='" & QuoteFilterValue(gid.iValue) & "'")
        Dim tabids As String = ""
        For Each drt As DataRow In tabdrs
            If Not String.IsNullOrEmpty(tabids) Then
                tabids &= ","
            End If
            tabids += "'" + QuoteFilterValue(Convert.ToString(drt("tabid"))) + "'"
        Next
        filter = ""
        ' When checked, the grid shows every displayed field of the gid. When unchecked, it shows
        ' fields of the current tab plus fields whose tabid matches no existing tab.
        If btnCheck.Checked Then
            filter = "gid='" & QuoteFilterValue(gid.iValue) & "' and isdisplay='1'"
        Else
            ' With no tabs, an empty in() list would be invalid, so the filter falls back to the
            ' current tab only.
            If String.IsNullOrEmpty(tabids) Then
                filter = "gid='" & QuoteFilterValue(gid.iValue) & "' and isdisplay='1' and tabid='" & QuoteFilterValue(tabid.iValue) & "'"
            Else
                filter = "gid='" & QuoteFilterValue(gid.iValue) & "' and isdisplay='1' and (tabid='" & QuoteFilterValue(tabid.iValue) & "' or not tabid in(" + tabids + "))"
            End If
        End If

        ' Results are sorted by porder before binding.
        GridView1.DataSource = iXmlProvider.GetDataViewRuntime("apfield", ModularService.GetPgid(gid.iValue), filter, "porder")
        GridView1.DataBind()
    End Sub

    Private Shared Function QuoteFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function
End Class
