' Builds a printable help document for program models chosen from a process-filtered grid.
' Changing the process dropdown refills the model grid and clears the report. Either export button
' runs QueryAction, which binds the DataRportHeader repeater to the selected models (or to all of
' them), then registers a startup script that prints element 'tableall'. For each bound model, the
' item handler fills nested repeaters: three with help notes split by code type, and one with
' field tips taken from the model's non-grid groups.
Imports System.Data
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility


Partial Class GEN0203
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Protected Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Header texts are set on every request, postbacks included; column 0 keeps its markup
        ' header.
        apmodelgrid.Columns(1).HeaderText = iMessage.GetString("GEN01Process_PID")
        apmodelgrid.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_pgname")
        apmodelgrid.Columns(3).HeaderText = iMessage.GetString("GEN01MODELG_PGID")
        apmodelGrid.Attributes("bordercolor") = "#666666"

        ' Toolbar and dropdown setup runs only on the first request; the dropdown lists approcess
        ' rows except the three excluded pids, ordered by porder.
        If Not IsPostBack Then
            btn.DataSchema = "GEN0203"
            btn.UserID = Belneren.Web.Business.Business.Userid
            btn.IsQuery = False
            btn.IsExecute = False
            pid.DataBind(iXmlProvider.GetDataView("approcess", "pid<>'DEMO' and pid<>'pop' and pid<>'gen'", "porder "), True, iItemType.ItemIsString)
        End If

    End Sub
#Region "分页打印"
    Private Sub QueryAction(ByVal isAll As Boolean)
        '''''将绑定代码单行抽成一个方法
        Dim dra() As DataRow
        Dim str As String = ""
        ' Posted pgid values arrive comma-separated; "A,B" gives "pgid='A' or pgid='B' or " and
        ' the Left call then strips the trailing "or ".
        Dim ary() As String = Split(Request("pgid"), ",")

        For Each tstr As String In ary
            str &= "pgid='" + Replace(tstr, "'", "''") + "' or "
        Next
        If str <> "" Then str = Left(str, Len(str) - 3)

        ' isAll passes an empty filter and ignores the posted selection.
        If isAll Then
            dra = iXmlProvider.SelectRecords("apmodel", "")
        Else
            dra = iXmlProvider.SelectRecords("apmodel", str)
        End If
        ' Binding raises DataRportHeader_ItemDataBound once per model row, which fills that row's
        ' nested repeaters.
        DataRportHeader.DataSource = dra
        DataRportHeader.DataBind()
        dra = Nothing
    End Sub
    

    Private Sub DataRportHeader_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles DataRportHeader.ItemDataBound
        Dim currdt As DataTable
        Dim currdv As DataView

        ' The nested repeaters must exist in the item template, or the later DataSource
        ' assignments fail on Nothing.
        Dim OperateMemoRP As Repeater = CType(e.Item.FindControl("OperateMemoRP"), Repeater)
        Dim Memo02RP As Repeater = CType(e.Item.FindControl("Memo02RP"), Repeater)
        Dim Memo03RP As Repeater = CType(e.Item.FindControl("Memo03RP"), Repeater)

        Dim FieldMemoRP As Repeater = CType(e.Item.FindControl("FieldMemoRP"), Repeater)
        Dim pgid As String = CStr(e.Item.DataItem("pgid"))
        ' Help rows are linked to the model through their pgid2 column.
        Dim drHelp() As DataRow = iXmlProvider.SelectRecords("aphelp", "pgid2='" & pgid & "'")
            ' Help rows are copied into a scratch table so the image URL and its visibility style
            ' can be computed before the rows are split by codetype.
            currdt = New DataTable
            currdt.Columns.Add(New DataColumn("memo", Type.GetType("System.String")))
            currdt.Columns.Add(New DataColumn("imagepath", Type.GetType("System.String")))
            currdt.Columns.Add(New DataColumn("ImageStyle", Type.GetType("System.String")))
            currdt.Columns.Add(New DataColumn("codetype", Type.GetType("System.String")))
        currdt.Columns.Add(New DataColumn("porder", Type.GetType("System.String")))
        Dim row As DataRow
        Dim dr As DataRow
            Dim strImagePath As String
            For Each row In drHelp
                dr = currdt.NewRow

            dr("memo") = row("memo")
            dr("codetype") = row("codetype")
            dr("porder") = row("porder")
            strImagePath = CStr(row("imagepath"))
            ' For image a.png, the path becomes ../help/images/ followed by GetPid(pgid) and
            ' /a.png; an empty name leaves the path blank and hides the image with display:none.
            If strImagePath <> "" Then
                dr("imagepath") = "../help/images/" & ModularService.GetPid(pgid) & "/" & strImagePath
                dr("ImageStyle") = ""
            Else
                dr("imagepath") = ""
                dr("ImageStyle") = "display:none"
            End If

            currdt.Rows.Add(dr)
        Next
        currdv = currdt.DefaultView

        ' The same DataView is refiltered three times; each repeater must be bound straight after
        ' its filter is set, because DataBind reads the rows at that moment.
        currdv.RowFilter = "codetype='01'"
        currdv.Sort = "porder asc"
        OperateMemoRP.DataSource = currdv
        OperateMemoRP.DataBind()
        drHelp = Nothing

        currdv.RowFilter = "codetype='02'"
        currdv.Sort = "porder asc"
        Memo02RP.DataSource = currdv
        Memo02RP.DataBind()

        currdv.RowFilter = "codetype='03'"
        currdv.Sort = "porder asc"
        Memo03RP.DataSource = currdv
        Memo03RP.DataBind()

            currdv = Nothing
            currdt.Dispose()
       
        ''''''''''''''''字段说明ht1@FieldMemoxtd2
        Dim strGids As String = ""
        Dim dra() As DataRow
        Dim row2 As DataRow
        ' Only groups whose formtype is neither g nor bg supply field tips.
        dra = iXmlProvider.SelectRecords("apmodelg", "pgid='" & pgid & "' and (formtype<>'g' and formtype<>'bg')")
        For Each row2 In dra
            ' For groups 1 and 2 this builds " gid='1' or gid='2'".
            If strGids <> "" Then
                strGids += " or gid='" & row2("gid") & "'"
            Else
                strGids += " gid='" & row2("gid") & "'"
            End If
        Next
        dra = Nothing

        If strGids <> "" Then
            ' The parentheses make the fieldtip condition apply to every gid alternative, not just
            ' the last.
            strGids = "(" & strGids & ") and fieldtip<>''"
        End If
        If strGids <> "" Then
            dra = iXmlProvider.SelectRecords("apfield", strGids, "gid desc,porder asc")
        Else
            ' With no qualifying groups, an empty array keeps FieldMemoRP empty instead of
            ' querying apfield without a filter.
            dra = New DataRow() {}
        End If
        FieldMemoRP.DataSource = dra
        FieldMemoRP.DataBind()
        dra = Nothing
    End Sub


#End Region
    ''' <summary>
    ''' An empty dropdown value lists every model, ordered by pid then porder; the report repeater
    ''' is cleared so an earlier printout does not linger.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim dv As DataView
        Dim filter As String
        If pid.iValue = "" Then
            filter = ""
        Else
            filter = "pid='" + pid.iValue + "'"
        End If
        dv = iXmlProvider.GetDataView("apmodel", filter, "pid,porder asc")
        apmodelGrid.DataSource = dv
        apmodelGrid.DataBind()
        DataRportHeader.DataSource = Nothing
        DataRportHeader.DataBind()
    End Sub

    ''' <summary>
    ''' QueryAction has to run first so the repeater content is rendered in the same response whose
    ''' startup script prints 'tableall'.
    ''' </summary>
    Private Sub ExportBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBtn.Click
        QueryAction(False)
        Dim ls_str As String
        ls_str = "<script language=javascript>" & vbNewLine
        ls_str = ls_str & " ctrlPrint(document.getElementById('tableall'));" & vbNewLine
        ls_str = ls_str & "</script>" & vbNewLine
        Page.ClientScript.RegisterStartupScript(GetType(String), "ls_str", ls_str)
    End Sub

    ''' <summary>
    ''' Same flow as ExportBtn_Click, but it prints every model regardless of selection.
    ''' </summary>
    Private Sub ExportBtn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBtn2.Click
        QueryAction(True)
        Dim ls_str As String
        ls_str = "<script language=javascript>" & vbNewLine
        ls_str = ls_str & " ctrlPrint(document.getElementById('tableall'));" & vbNewLine
        ls_str = ls_str & "</script>" & vbNewLine
        Page.ClientScript.RegisterStartupScript(GetType(String), "ls_str", ls_str)
    End Sub


End Class
