' Maintains the help records of code type 03 that tie the function named by the query-string pgid
' to other functions, shown in a grid with each referenced function's name, memo and image path.
' The pid dropdown filters the pgid dropdown through apmodel. Save, delete and query all rebuild
' the same pgid2/codetype filter from the query string. The pgidedit field switches Save between
' adding a new link (empty) and editing the link it names, so Query or Add must set it before
' Save.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess

Public Class AboutWork
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Headers and button captions are set on every request, postbacks included, so they are
        ' never taken from view state.
        grid1.Columns(1).HeaderText = iMessage.GetString("gen010104_pgid")
        grid1.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_pgname")
        grid1.Columns(3).HeaderText = iMessage.GetString("Memo")

        AddBtn.Text = iMessage.GetString("btn_New")
        DelBtn.Text = iMessage.GetString("btn_Del")
        SaveBtn.Text = iMessage.GetString("btn_Save")

        If Not IsPostBack Then

            pid.DataBind(iXmlProvider.GetDataView("approcess", "pid<>'GEN' and pid<>'pop'", "porder"), True)
            ' The pgid list is filtered by whatever pid value the first bind left selected.
            pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & FilterLiteral(pid.iValue) & "'", "porder"), True)

            Call BindGrid()
        End If

    End Sub

    Private Sub BindGrid()
        Dim ds As DataView
        Dim da As DataTable
        Dim p As DataRow
        Dim where As String

        '參考功能ID
        Dim pgid2 As String = Request.QueryString("pgid")
        requestpgid.iValue = pgid2
        ' Every link row for this page has pgid2 equal to the query-string pgid and codetype 03;
        ' the referenced function sits in pgidbefore.
        ds = iXmlProvider.GetDataView("aphelp", "pgid2='" & FilterLiteral(pgid2) & "' and codetype='03'", "porder")

        where = ""

        da = New DataTable
        da.Columns.Add("pgid", GetType(String))
        da.Columns.Add("name", GetType(String))
        da.Columns.Add("memo", GetType(String))
        da.Columns.Add("imagepath", GetType(String))

        For Each x As DataRowView In ds
            p = da.NewRow
            p("pgid") = x("pgidbefore")

            ' A failed name lookup is swallowed, so the row still appears with an empty name.
            Try
                p("name") = ModularService.GetApModel(CStr(p("pgid")))("name")
            Catch ex As Exception
            End Try

            p("memo") = x("memo")
            p("imagepath") = x("imagepath")

            da.Rows.Add(p)
        Next

        Me.grid1.DataSource = da
        Me.grid1.DataBind()
    End Sub

    Protected Sub AddBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        pid.iValue = ""
        pgid.iValue = ""
        memo.iValue = ""
        pgidedit.iValue = ""
    End Sub

    Protected Sub DelBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DelBtn.Click
        Dim whereid As String
        Dim where2 As String
        Dim values As String = Request("delRecord")

        '參考功能ID
        whereid = "pgid2='" & FilterLiteral(Request.QueryString("pgid")) & "' and codetype='03'"

        If values = "" Then Exit Sub

        '參考功能
        where2 = ""

        Dim db As String()
        Dim p As String

        ' For delRecord "A,B" this builds " pgidbefore='A' or  pgidbefore='B'".
        db = Split(values, ",")
        For Each p In db
            If where2 <> "" Then where2 &= " or "
            where2 &= " pgidbefore='" & FilterLiteral(p) & "'"
        Next
        If where2 <> "" Then
            ' The parentheses keep the OR terms from escaping the pgid2 and codetype conditions.
            whereid &= " and (" & where2 & ")"
            iXmlProvider.DeleteRecords("aphelp", whereid)
        End If

        memo.iValue = ""
        pgidedit.iValue = ""

        Call BindGrid()

    End Sub

    Protected Sub SaveBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        ' Nothing is saved until a referenced function is chosen.
        If pgid.iValue = "" Then Exit Sub

        Dim where As String = ""

        If pgidedit.iValue = "" Then
            where = "pgid2='" & FilterLiteral(Request.QueryString("pgid")) & "' and codetype='03' and pgidbefore='" & FilterLiteral(pgid.iValue) & "'"

            ' The insert is skipped when a link to the same function already exists, so duplicates
            ' are not created.
            If iXmlProvider.SelectRecords("aphelp", where).Length = 0 Then
                iXmlProvider.AddRecord("aphelp", New Object() {Request.QueryString("pgid"), Nothing, memo.iValue, "", "000", "03", pgid.iValue, "0"})
            End If
        Else
            ' In edit mode the row is found by its old pgidbefore (pgidedit), which lets the
            ' referenced function itself be changed to pgid.iValue.
            where = "pgid2='" & FilterLiteral(Request.QueryString("pgid")) & "' and codetype='03' and pgidbefore='" & FilterLiteral(pgidedit.iValue) & "'"
            '修改
            Dim drv As DataRow()
            drv = iXmlProvider.SelectRecords("aphelp", where)
            If drv.Length > 0 Then
                drv(0)("memo") = memo.iValue
                drv(0)("pgidbefore") = pgid.iValue
            End If

        End If

        Call BindGrid()

    End Sub

    Protected Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged

        pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & FilterLiteral(pid.iValue) & "'", "porder"), True)

    End Sub

    Private Sub QueryBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QueryBtn.Click

        ' The owning pid is derived from the function being edited so the pgid list can be rebound
        ' with that function preselected.
        pid.iValue = ModularService.GetPid(Me.pgidedit.iValue)
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & FilterLiteral(pid.iValue) & "'", "porder"), True, iItemType.ItemIsString, Me.pgidedit.iValue)
        Dim drv As DataRow()
        drv = iXmlProvider.SelectRecords("aphelp", "pgid2='" & FilterLiteral(Request.QueryString("pgid")) & "' and codetype='03' and pgidbefore='" & FilterLiteral(pgidedit.iValue) & "'")
        If drv.Length > 0 Then
            memo.iValue = CType(drv(0)("memo"), String)
            imagepath.iValue = CType(drv(0)("imagepath"), String)
        Else
            memo.iValue = ""
            imagepath.iValue = ""
        End If

    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted filter literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function FilterLiteral(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function
End Class
