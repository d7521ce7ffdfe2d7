' Edits one program page definition through a toolbar-driven form bound to the "SpecForm" schema,
' and shows the field lists of that page's screen sections in editable grids. Page_Load fills the
' lookup lists and then either loads an existing record from the query string and draws its grids,
' or prepares an empty Add form when npg is "newload". QueryAction chooses the sections from the
' function code in codept, and each section's query button redraws one grid through
' ReturnGridView, which copies matching apfield rows into a display table. btn_ToolBarClick saves
' or deletes the record, keeps related rows and Session values in step, and reloads the frames by
' client script. setGridViewAttributes runs at the end of every load and every toolbar click.
Imports System.Web.UI
Imports Belneren.Web.DataAccess.iXmlProvider
Imports Belneren.Web.Gen.Business.AddApmodeg
Imports Belneren.Web.Utility
Imports Belneren.Web.Utility.iMessage
Imports Belneren.Web.Business.AccessRight
Imports Belneren.Web.DataAccess.iXmlProcess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls.iCommon
Imports Belneren.Web.Utility.iDateFunctions
Imports Belneren.Web.Business.RSS
Imports Belneren.Web.DataAccess
Imports Belneren.Web.DataAccess.ModularService

Partial Public Class SpecForm
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The schema name set here is what db_Query, db_Insert, db_Update and db_Delete are
            ' given later, so it must be assigned before any of them runs.
            btn.DataSchema = "SpecForm"    'XML schema
            SetUserRight(btn)                   '權限

            ' Programs with pid GEN or POP are left out of the program list.
            Dim pidfilter As String = "pid<>'GEN' and pid<>'POP'"
            '--程序主檔
            pid.DataBind(GetDataView("approcess", pidfilter, "porder asc"), True, iItemType.ItemIsString)
            '--功能碼
            codept.DataBind(ModularService.ReturnCodePtDataTable.DefaultView)

            ' Any npg value other than "newload", including no value at all, opens an existing
            ' record.
            If Not (Request.QueryString("npg") = "newload") Then

                ' db_Query fills the controls in panel1 from the query string and returns the
                ' loaded row, whose apmenucode is applied once the menu list for the loaded pid
                ' exists.
                Dim row As DataRow = db_Query(panel1, btn.DataSchema, Request.QueryString)

                '作業模組
                Try
                    ' The menu list is filtered by the pid that db_Query just loaded, so it can
                    ' only be bound here; any exception from binding or from CStr on the stored
                    ' code is caught and ignored, so loading continues.
                    apmenucode.DataBind(GetDataView("apmenu", "pid='" & FilterValue(pid.iValue) & "'", "porder asc"), True, iItemType.ItemIsString)
                    apmenucode.iValue = CStr(row("apmenucode"))
                Catch ex As Exception

                End Try

                '畫面結構
                Dim tmprows() As DataRow = SelectRecords("apmodelg", "pgid='" & FilterValue(pgid.iValue) & "'", "gid asc")
                ' Every apmodelg row of the page is scanned in gid order: bg and bf rows set the
                ' detail table name and all other rows set the master table name, so when several
                ' rows share a kind the last one wins.
                Dim DataRowitem As DataRow
                For Each DataRowitem In tmprows
                    If DataRowitem("formtype") = "bg" Or DataRowitem("formtype") = "bf" Then
                        tbnames.iValue = CStr(DataRowitem("tbname"))
                    Else
                        tbnamem.iValue = CStr(DataRowitem("tbname"))
                    End If
                Next

                ' The detail-table inputs are shown on the client only when a detail table name
                ' was found.
                If Not (tbnames.iValue = "") Then
                    Dim tmpstr As String = "<script language='javascript'>" & vbCrLf
                    tmpstr = tmpstr & "Tablebs.style.display='block';" & vbCrLf
                    tmpstr = tmpstr & "Tablebsa.style.display='block';" & vbCrLf
                    tmpstr = tmpstr & "</script>" & vbCrLf
                    Page.ClientScript.RegisterStartupScript(Me.GetType, "closed", tmpstr)
                End If

                'session 給left用的

                Session("gen01_pid") = pid.iValue
                ' gen01_pid is read back when the page is next opened with npg=newload, so a new
                ' record starts under the program last viewed.
                Session("gen01_pgid") = pgid.iValue

                ' oPid keeps the pid as it was loaded, so the Edit branch of btn_ToolBarClick can
                ' tell whether the user moved the record to another program.
                oPid.Value = pid.iValue

                ' The client variable ParentPage_NPG is set to an empty string in Edit mode and to
                ' 'newload' in Add mode.
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='';", True)
                QueryAction()
                btn.PgMode = PageMode.Edit
            Else
                ' Add mode: the date defaults to today for the CN region and the menu list is
                ' bound for the pid taken from Session.
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region)
                pid.iValue = Session("gen01_pid")
                apmenucode.DataBind(GetDataView("apmenu", "pid='" & FilterValue(pid.iValue) & "'", "porder asc"), True, iItemType.ItemIsString)
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='newload';", True)
                btn.PgMode = PageMode.Add
            End If
        End If

        ' Runs on postbacks as well, so border colours and report buttons are set again on each
        ' request from codept's current value.
        setGridViewAttributes()

    End Sub

    ''' <summary>
    ''' Passes the form's pid, pgid, master and detail table names and both code values to
    ''' AddApmodeg; it is called only after db_Insert has succeeded.
    ''' </summary>
    Private Sub AddPgid()
        '更新 protal_tbapmodeg by gid
        Belneren.Web.Gen.Business.AddApmodeg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue, 0)
    End Sub

    Private Sub EditPgid()
        '更新 protal_tbapmodeg by gid
        Belneren.Web.Gen.Business.AddApmodeg.EditPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside the '...' literals of the filter strings
    ''' built here, e.g. O'Neil becomes O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function FilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Menus are filtered by program, so the menu list is rebound whenever pid changes.
    ''' </summary>
    Protected Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        '作業模組
        apmenucode.DataBind(GetDataView("apmenu", "pid='" & FilterValue(pid.iValue) & "'", "porder asc"), True, iItemType.ItemIsString)
    End Sub

    ''' <summary>
    ''' Codes 14, 19, 11 and 17 draw the four master/detail sections (g, f, bg, bf); any other code,
    ''' "04" included, draws only the report query and report content sections.
    ''' </summary>
    Private Sub QueryAction()
        Select Case codept.iValue
            Case "14", "19", "11", "17"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                '是否顯示欄位
                Select Case codept.iValue
                    ' Columns 3, 7 and 8 are shown on the master grid only for code 19, and on the
                    ' detail grid below only for code 17.
                    Case "19"
                        MasterGridView.Columns(3).Visible = True
                        MasterGridView.Columns(7).Visible = True
                        MasterGridView.Columns(8).Visible = True
                    Case Else
                        MasterGridView.Columns(3).Visible = False
                        MasterGridView.Columns(7).Visible = False
                        MasterGridView.Columns(8).Visible = False
                End Select

                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
                '是否顯示欄位

                Select Case codept.iValue
                    Case "17"
                        DetailGridView.Columns(3).Visible = True
                        DetailGridView.Columns(7).Visible = True
                        DetailGridView.Columns(8).Visible = True
                    Case Else
                        DetailGridView.Columns(3).Visible = False
                        DetailGridView.Columns(7).Visible = False
                        DetailGridView.Columns(8).Visible = False
                End Select

                ReturnGridView(DetailFormView, UpdatePanel4, "bf")
            Case Else
                ReturnGridView(ReportQueryView, UpdatePanel6, "rq")
                ReturnGridView(ReportContentView, UpdatePanel7, "rc")
        End Select
    End Sub

    ''' <summary>
    ''' Report buttons for add, save and delete, with localized captions, are switched on for every
    ''' code except "04".
    ''' </summary>
    Private Sub setGridViewAttributes()
        MasterGridView.Attributes("bordercolor") = "#666666"
        MasterFormView.Attributes("bordercolor") = "#666666"
        DetailGridView.Attributes("bordercolor") = "#666666"
        DetailFormView.Attributes("bordercolor") = "#666666"
        ReportQueryView.Attributes("bordercolor") = "#666666"

        '具體設定按鈕
        If Not (codept.iValue = "04") Then
            ReportQueryView.ButtonItemLayOut.AllowAddNew = True
            ReportQueryView.ButtonItemLayOut.AddButtonText = GetString("btn_New")
            ReportQueryView.ButtonItemLayOut.AllowSaveData = True
            ReportQueryView.ButtonItemLayOut.SaveButtonText = GetString("btn_Save")
            ReportQueryView.ButtonItemLayOut.AllowDelete = True
            ReportQueryView.ButtonItemLayOut.DelButtonText = GetString("btn_Del")
            ReportQueryView.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()"
        End If

        ReportContentView.Attributes("bordercolor") = "#666666"

        If codept.iValue <> "04" Then
            ReportContentView.ButtonItemLayOut.AllowAddNew = True
            ReportContentView.ButtonItemLayOut.AddButtonText = GetString("btn_New")
            ReportContentView.ButtonItemLayOut.AllowSaveData = True
            ReportContentView.ButtonItemLayOut.SaveButtonText = GetString("btn_Save")
            ReportContentView.ButtonItemLayOut.AllowDelete = True
            ReportContentView.ButtonItemLayOut.DelButtonText = GetString("btn_Del")
            ReportContentView.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()"
        End If
    End Sub

    ''' <summary>
    ''' Rebinding the master grid rebuilds its rows, and the column rule from QueryAction is then
    ''' applied again.
    ''' </summary>
    Protected Sub MasterGridQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MasterGridQuery.Click
        ReturnGridView(MasterGridView, UpdatePanel1, "g")

        Select Case codept.iValue
            Case "19"
                MasterGridView.Columns(3).Visible = True
                MasterGridView.Columns(7).Visible = True
                MasterGridView.Columns(8).Visible = True
            Case Else
                MasterGridView.Columns(3).Visible = False
                MasterGridView.Columns(7).Visible = False
                MasterGridView.Columns(8).Visible = False
        End Select
    End Sub
    Private Sub MasterFormQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MasterFormQuery.Click
        ReturnGridView(MasterFormView, UpdatePanel2, "f")
    End Sub
    ''' <summary>
    ''' The detail grid follows the same pattern, with code 17 deciding its extra columns.
    ''' </summary>
    Private Sub DetailGridQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DetailGridQuery.Click
        ReturnGridView(DetailGridView, UpdatePanel3, "bg")

        Select Case codept.iValue
            Case "17"
                DetailGridView.Columns(3).Visible = True
                DetailGridView.Columns(7).Visible = True
                DetailGridView.Columns(8).Visible = True
            Case Else
                DetailGridView.Columns(3).Visible = False
                DetailGridView.Columns(7).Visible = False
                DetailGridView.Columns(8).Visible = False
        End Select

    End Sub
    Private Sub DetailFormQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DetailFormQuery.Click
        ReturnGridView(DetailFormView, UpdatePanel4, "bf")
    End Sub
    Private Sub ReportContentQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReportContentQuery.Click
        ReturnGridView(ReportContentView, UpdatePanel7, "rc")
    End Sub
    Private Sub ReportQueryQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReportQueryQuery.Click
        ReturnGridView(ReportQueryView, UpdatePanel6, "rq")
    End Sub

    ''' <summary>
    ''' Builds a table of string columns, copies into it each apfield row that matches the section,
    ''' and binds it to the given grid and update panel.
    ''' </summary>
    Private Sub ReturnGridView(ByVal inGridView As iEditGridView, ByVal Up As UpdatePanel, ByVal PageType As String)


        '傳進來的參數：pgid,PageType
        Dim dt As New DataTable("apfield2")

        dt.Columns.Add(New DataColumn("fid", GetType(System.String)))
        dt.Columns.Add(New DataColumn("fname", GetType(System.String)))
        dt.Columns.Add(New DataColumn("codeft", GetType(System.String)))
        dt.Columns.Add(New DataColumn("codeftname", GetType(System.String)))
        dt.Columns.Add(New DataColumn("fieldtype", GetType(System.String)))
        dt.Columns.Add(New DataColumn("isdisplay", GetType(System.String)))
        dt.Columns.Add(New DataColumn("isquery", GetType(System.String)))
        dt.Columns.Add(New DataColumn("isdisable", GetType(System.String)))
        dt.Columns.Add(New DataColumn("porder", GetType(System.String)))
        dt.Columns.Add(New DataColumn("porderg", GetType(System.String)))
        dt.Columns.Add(New DataColumn("codedf", GetType(System.String)))
        dt.Columns.Add(New DataColumn("codedfname", GetType(System.String)))
        dt.Columns.Add(New DataColumn("isgroup", GetType(System.String)))
        dt.Columns.Add(New DataColumn("grouptype", GetType(System.String)))
        dt.Columns.Add(New DataColumn("totaltype", GetType(System.String)))
        dt.Columns.Add(New DataColumn("fnameg", GetType(System.String)))
        dt.Columns.Add(New DataColumn("allownull", GetType(System.String)))
        dt.Columns.Add(New DataColumn("IsPrint", GetType(System.String)))
        dt.Columns.Add(New DataColumn("memo", GetType(System.String)))

        '建立where條件
        Dim strwhere As String = ""
        Dim strsort As String = ""
        ' Report sections filter on gid equal to pgid itself, while the other sections add their
        ' suffix, e.g. pgid "P01" with "bg" gives gid='P01bg'.
        Select Case PageType
            Case "rq"
                '查詢條件設定
                Select Case codept.iValue
                    ' For code "04" the query section lists every field of the page with query
                    ' fields first; for other codes it lists only fields with isquery='1', ordered
                    ' by porderg.
                    Case "04"
                        strwhere = "gid='" & FilterValue(pgid.iValue) & "'"
                        strsort = "isquery desc,porder asc"
                    Case Else
                        strwhere = "gid='" & FilterValue(pgid.iValue) & "' and isquery='1'"
                        strsort = "porderg asc"
                End Select
            Case "rc"
                ' Content lists fields that are displayed, plus fields that are neither displayed
                ' nor queried.
                strwhere = "gid='" & FilterValue(pgid.iValue) & "' and (isdisplay='1' or (isdisplay='0' and isquery='0'))"
                strsort = "porder asc"
            Case Else
                strwhere = "gid='" & FilterValue(pgid.iValue & PageType) & "'"
                strsort = "porder asc"
        End Select
        '依where取得資料表
        Dim wDrs() As DataRow = SelectRecords("apfield", strwhere, strsort)
        Dim dr As DataRow

        '整筆資料處理
        Dim strdata As String
        Dim wrdr As DataRow
        For Each wrdr In wDrs
            dr = dt.NewRow
            '逐欄處理
            dr("fid") = wrdr("fid")
            dr("fname") = wrdr("fname")
            dr("codeft") = wrdr("codeft")
            ' codeftname is the entry in ReturnControlTypeNV for the field's codeft.
            dr("codeftname") = ReturnControlTypeNV.Item(wrdr("codeft").ToString)
            dr("fieldtype") = wrdr("fieldtype")
            dr("isdisplay") = wrdr("IsDisplay")
            dr("isquery") = wrdr("isquery")
            dr("isdisable") = wrdr("isdisable")
            dr("porder") = wrdr("porder")
            dr("porderg") = wrdr("porderg")
            dr("codedf") = wrdr("codedf")

            '設定目寫的內容,表單檢查檢案內容
            strdata = ""
            ' Default-value codes are turned into labels for the grid, e.g. "03" gives "ThisDay";
            ' an unlisted code leaves an empty label.
            Select Case wrdr("codedf").ToString
                Case "01"
                    strdata = "Session"
                Case "02"
                    strdata = "Table"
                Case "03"
                    strdata = "ThisDay"
                Case "07"
                    strdata = "ThisTime"
                Case "04"
                    strdata = "ThisMonth"
                Case "05"
                    strdata = "ThisYear"
                Case "dc"
                    strdata = "Constant"
                Case "ds"
                    strdata = "SQL"
            End Select

            dr("codedfname") = strdata

            dr("isgroup") = wrdr("isgroup")
            dr("grouptype") = wrdr("grouptype")
            dr("totaltype") = wrdr("totaltype")
            dr("fnameg") = wrdr("fnameg")
            dr("allownull") = wrdr("allownull")
            dr("IsPrint") = wrdr("IsPrint")
            dr("memo") = wrdr("memo")

            dt.Rows.Add(dr)


        Next

        ' Report sections with no matching fields still get one blank row, so their grid is never
        ' bound empty.
        If (PageType = "rq" Or PageType = "rc") And dt.Rows.Count = 0 Then
            dt.Rows.Add(dt.NewRow)
        End If

        ' The grid is bound first and then given its update panel before RegisterScript runs.
        inGridView.DataSource = dt
        inGridView.DataBind()
        inGridView.iUpdatePanel = Up
        inGridView.RegisterScript()

        dt.Dispose()
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim npg As String
        npg = "apmodelg"  '儲存這個畫面 返回左邊選單的 menuid

        Dim strJavaScript As String = ""
        Select Case btn.ButtonID
            Case iButtonID.Save
                '/* 工具列按下存檔按鈕，大多數時候一般畫面只需要將程式呼叫以下函式即可 */
                '控制必輸項目
                '主檔名稱
                If (codept.iValue = "11" Or codept.iValue = "17" Or codept.iValue = "14" Or codept.iValue = "19" Or codept.iValue = "04") AndAlso tbnamem.iValue = "" Then
                    btn.MsgBox(GetString("Content_Mandatory", ChrW(&HE64A) & "咀" & ChrW(&HE6BD)), btn.PgMode)
                    Exit Sub
                End If

                '明細檔名稱
                If (codept.iValue = "11" Or codept.iValue = "17") AndAlso tbnames.iValue = "" Then
                    btn.MsgBox(GetString("Content_Mandatory", "ō咀" & ChrW(&HE6BD)), btn.PgMode)
                    Exit Sub
                End If

                ' Insert, AddPgid and the redraw run in this order inside one Try, so a failure at
                ' any step shows its message and keeps Add mode; the Session and script lines
                ' after the Try run either way.
                If btn.PgMode = PageMode.Add Then

                    Try
                        db_Insert(panel1, btn.DataSchema)
                        '更新 protal_tbapmodeg
                        AddPgid()
                        QueryAction()
                        btn.MsgBox(GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try

                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                    Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='';", True)

                ElseIf btn.PgMode = PageMode.Edit Then
                    Dim row_temp As DataRow
                    Dim updatehr As DataRow
                    Dim DataRowitem As DataRow
                    Dim DataRowdetail As DataRow

                    Try
                        ' row_temp stays Nothing if db_Update throws, and the child-row updates
                        ' below are then skipped.
                        row_temp = db_Update(panel1, btn.DataSchema)
                        '更新 protal_tbapmodeg
                        EditPgid()
                        QueryAction()
                        btn.MsgBox(GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try

                    '修改pid與codeap
                    If row_temp IsNot Nothing Then
                        ' Each child row reached through the apmodelapmodelg relation gets the
                        ' form's current pid and codeap.
                        For Each updatehr In row_temp.GetChildRows("apmodelapmodelg")
                            updatehr("pid") = pid.iValue
                            updatehr("codeap") = codeap.iValue
                        Next

                        ' Only when pid differs from the loaded value in oPid are the apfield rows
                        ' under each child, reached through apmodelgapfield, given the new pid as
                        ' well.
                        If Not (oPid.Value = pid.iValue) Then
                            For Each DataRowitem In row_temp.GetChildRows("apmodelapmodelg")
                                DataRowitem("pid") = pid.iValue
                                For Each DataRowdetail In DataRowitem.GetChildRows("apmodelgapfield")

                                    DataRowdetail("pid") = pid.iValue
                                Next
                            Next
                        End If
                    End If

                End If
                ' After any save attempt, successful or not, the left frame reloads SpecGrid.aspx
                ' with npg=apmodelg.
                strJavaScript = strJavaScript & "parent.frames.left.document.location.href='SpecGrid.aspx?npg=" & npg & "';" & vbCrLf
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "closed", strJavaScript, True)
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='';", True)

            ' Even when the delete fails, the left list is reloaded and the right frame is opened
            ' again as a new, empty record.
            Case iButtonID.ConfirmDel
                Try
                    db_Delete(panel1, btn.DataSchema)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
                strJavaScript = strJavaScript & "parent.frames.left.document.location.href='SpecGrid.aspx?npg=" & npg & "';" & vbCrLf

                strJavaScript = strJavaScript & "parent.frames.right.document.location.href='SpecForm.aspx?npg=newload';" & vbCrLf

                Page.ClientScript.RegisterStartupScript(Me.GetType(), "closed", strJavaScript, True)
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='newload';", True)

        End Select

        ' Button settings are applied again using codept as it stands after the save or delete.
        setGridViewAttributes()
    End Sub

End Class
