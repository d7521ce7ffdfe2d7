' Builds the editable grid of field definitions for a generator form and handles the form's
' toolbar and SQL-generation buttons. ReturnGridView uses a page-type code to pick the source
' table, filter and sort order for iXmlProvider. It copies each matching record into a detached
' table of string columns, adds readable names for coded values, and binds the result to the grid
' it is given. The toolbar handler checks required table names by codept, then inserts, updates or
' deletes through iXmlProcess and pushes pid down to child rows. Each gid is passed through
' FilterLiteral before it goes into a filter string.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular

Partial Public Class gen01Form
    Inherits System.Web.UI.Page

#Region " ReturnGridView() -- 副表數據集設置 "

    ''' <summary>
    ''' Fills inGridView for one section of the form. PageType selects where the gid comes from
    ''' (pgid, batch_gid or new_gid, sometimes with PageType appended) and which sort column
    ''' applies. Up is attached to the grid before binding. For some page types an empty result
    ''' still shows one hidden or highlighted row, so new entries can be added.
    ''' </summary>
    Private Sub ReturnGridView(ByVal inGridView As iEditGridView, ByVal Up As System.Web.UI.UpdatePanel, ByVal PageType As String)
        ' The column names here are what the grid binds to. Some differ from the source field
        ' names: the source IsDisplay is copied into isdisplay. The *name columns do not exist in
        ' the source and are computed in the loop below.
        Dim tbApfield2 As DataTable = New DataTable("apfield2")
        tbApfield2.Columns.Add(New DataColumn("fid", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("fname", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("codeft", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("codeftg", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("codeftname", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("codeftgname", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("fieldtype", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("isdisplay", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("isquery", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("isdisable", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("porder", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("porderg", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("codedf", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("codedfname", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("isgroup", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("grouptype", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("totaltype", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("fnameg", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("allownull", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("IsPrint", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("memo", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("ishplink", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("extbname", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("isorder", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("isordername", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("autopb", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("fieldtypename", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("IsDisplayqr", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("checkkey", GetType(String)))
        tbApfield2.Columns.Add(New DataColumn("allowcustom", GetType(String)))
        Dim tbApfieldWhere As String = ""
        Dim tbApfieldOrder As String = ""
        Dim ndr As DataRow
        Dim hasrow As Boolean
        Dim codedfname As String
        Dim fieldQuerySource As String = ""
        Dim tbApfield() As DataRow
        Dim fieldtypename, isordername As String
        ' Each branch sets a filter of the form gid='value'. For "g", "f", "bg" and "bf" the page
        ' type is appended to pgid. For example, pgid "A01" with PageType "g" filters on
        ' gid='A01g'. "bc" and "bq" use batch_gid, "new" uses new_gid, and any other code uses
        ' pgid alone.
        Select Case PageType
            Case "rq"
                Select Case codept.iValue
                    ' With codept "04", query-flagged rows sort first (isquery desc), then by
                    ' porder. Other codept values sort by porderg only.
                    Case "04" '查詢與業務列印相同
                        tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue) & "'"
                        tbApfieldOrder = "isquery desc,porder asc"
                    Case Else
                        tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue) & "'"
                        tbApfieldOrder = "porderg asc"
                End Select
            Case "rc"
                tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue) & "'"
                tbApfieldOrder = "porder asc"
            Case "bc"
                tbApfieldWhere = "gid='" & FilterLiteral(batch_gid.iValue) & "'"
                tbApfieldOrder = "porder asc"
            Case "bq" '修改查詢列的排序為porderg
                tbApfieldWhere = "gid='" & FilterLiteral(batch_gid.iValue) & "'"
                tbApfieldOrder = "porderg asc"
            Case "bg"
                tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue & PageType) & "'"
                tbApfieldOrder = "porder asc"
                fieldQuerySource = "gen01fieldg.aspx?pgid=" & pgid.iValue & "&pid=" & pid.iValue & "&gid=" & pgid.iValue & PageType & "&fid="
            Case "bf"
                tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue & PageType) & "'"
                tbApfieldOrder = "porder asc"
            Case "g"
                tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue & PageType) & "'"
                tbApfieldOrder = "porder asc"
            Case "f"
                tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue & PageType) & "'"
                tbApfieldOrder = "porder asc"
            Case "new"
                tbApfieldWhere = "gid='" & FilterLiteral(new_gid.iValue) & "'"
                tbApfieldOrder = "porder asc"
            Case Else
                tbApfieldWhere = "gid='" & FilterLiteral(pgid.iValue) & "'"
                tbApfieldOrder = "isquery desc,porder asc"
        End Select
        Dim selTable As String = "apfield"
        ' apfieldquery is read only for "bq" or "rq" when codept is not "04". So "rq" with codept
        ' "04" reads apfield, using the isquery-first order set above. selTable records the choice
        ' for the checkkey copy inside the loop.
        If (PageType = "bq" Or PageType = "rq") And codept.iValue <> "04" Then
            tbApfield = iXmlProvider.SelectRecords("apfieldquery", tbApfieldWhere, tbApfieldOrder)
            selTable = "apfieldquery"
        Else
            tbApfield = iXmlProvider.SelectRecords("apfield", tbApfieldWhere, tbApfieldOrder)
            selTable = "apfield"
        End If

        ' Each source record becomes one new row. Plain columns are copied as they are.
        ' codeftname, codeftgname, codedfname, isordername and fieldtypename are derived from
        ' codes, so the grid can show a name next to each code.
        For Each row As DataRow In tbApfield
            ndr = tbApfield2.NewRow
            ndr("fid") = row("fid")
            ndr("fname") = row("fname")
            ndr("codeft") = row("codeft")
            ndr("codeftg") = row("codeftg")
            ' The display text for both control-type codes comes from ReturnControlTypeNV, called
            ' on the code's string form.
            ndr("codeftname") = DataAccess.ModularService.ReturnControlTypeNV(row("codeft").ToString)
            ndr("codeftgname") = DataAccess.ModularService.ReturnControlTypeNV(row("codeftg").ToString)
            ndr("fieldtype") = row("fieldtype")
            ndr("isdisplay") = row("IsDisplay")
            ndr("isquery") = row("isquery")
            ndr("isdisable") = row("isdisable")
            ndr("porder") = row("porder")
            ndr("porderg") = row("porderg")

            ndr("codedf") = row("codedf")
            codedfname = ""
            ' Maps the default-value source code to a label. A code not listed, including an empty
            ' or DBNull value (ToString gives ""), leaves codedfname as "".
            Select Case row("codedf").ToString
                Case "01"
                    codedfname = "Session"
                Case "02"
                    codedfname = "Table"
                Case "03"
                    codedfname = "ThisDay"
                Case "07"
                    codedfname = "ThisTime"
                Case "04"
                    codedfname = "ThisMonth"
                Case "05"
                    codedfname = "ThisYear"
                Case "dc"
                    codedfname = "Constant"
                Case "ds"
                    codedfname = "SQL"
            End Select
            ndr("codedfname") = codedfname

            ndr("isorder") = row("isorder")
            isordername = ""
            ' The sort flag "0"/"1"/"2" becomes None/Asc/Desc. Any other value gives an empty
            ' name.
            Select Case row("isorder").ToString
                Case "0"
                    isordername = "None"
                Case "1"
                    isordername = "Asc"
                Case "2"
                    isordername = "Desc"
            End Select
            ndr("isordername") = isordername

            ndr("isgroup") = row("isgroup")
            ndr("grouptype") = row("grouptype")
            ndr("totaltype") = row("totaltype")
            ndr("fnameg") = row("fnameg")
            ndr("allownull") = row("allownull")
            ndr("IsPrint") = row("IsPrint")
            ndr("ishplink") = row("ishplink")
            ndr("extbname") = row("extbname")
            ndr("autopb") = row("autopb")
            ndr("memo") = row("memo")
            fieldtypename = ""
            ' Maps the stored type keyword to its label. For example, "month" shows as YearMonth
            ' and "idy" as iDentity. Unlisted keywords give "".
            Select Case row("fieldtype").ToString
                Case "date"
                    fieldtypename = "Date"
                Case "string"
                    fieldtypename = "String"
                Case "month"
                    fieldtypename = "YearMonth"
                Case "idy"
                    fieldtypename = "iDentity"
                Case "numeric"
                    fieldtypename = "Numeric"
                Case "money"
                    fieldtypename = "Money"
                Case "int"
                    fieldtypename = "Integer"
            End Select
            ndr("fieldtypename") = fieldtypename
            ndr("IsDisplayqr") = row("IsDisplayqr")
            ' checkkey is read only from apfield records. Rows built from apfieldquery leave this
            ' column as DBNull.
            If selTable = "apfield" Then
                ndr("checkkey") = row("checkkey")
            End If
            ndr("allowcustom") = row("allowcustom")
            tbApfield2.Rows.Add(ndr)
        Next

        hasrow = False
        '加入空行
        If (PageType = "rq" Or PageType = "rc" Or PageType = "bq" Or PageType = "bc" Or PageType = "new") And tbApfield2.Rows.Count = 0 Then
            tbApfield2.Rows.Add(tbApfield2.NewRow)
            hasrow = True
        End If

        ' The update panel is assigned before DataBind, so the grid is linked to its panel when it
        ' builds its rows.
        inGridView.iUpdatePanel = Up
        inGridView.DataSource = tbApfield2
        inGridView.DataBind()
        ' Rows(0) is the blank row added above. It is tagged RowState.Add and coloured so it is
        ' treated as a new entry. In the "new" section it is hidden as well.
        If hasrow Then
            inGridView.Rows(0).Attributes("RowState") = "RowState.Add"
            inGridView.Rows(0).Attributes("bgcolor") = "LightGreen"
            If PageType = "new" Then
                inGridView.Rows(0).Attributes("style") = "display:none"
            End If
        End If

        ' The working table is cleared and disposed only after DataBind and the Rows(0) edits,
        ' which all need its data.
        tbApfield2.Clear()
        tbApfield2.Dispose()
        tbApfield = Nothing
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value stays inside the quoted gid literal. For example, A'1
    ''' becomes A''1. Nothing becomes "", which yields gid=''.
    ''' </summary>
    Private Function FilterLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

#End Region

#Region "工具欄事件處理"

    ''' <summary>
    ''' Handles Save and ConfirmDel from the toolbar. A validation failure or an edit failure leaves
    ''' through Exit Sub. In those cases no frame-reload script is registered and
    ''' setGridViewAttributes is not called.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save 'btnSave              <-- Do not modify.
                ' For codept 11, 17, 14, 19 or 04 a main table name (tbnamem) is required. Only 11
                ' and 17 also need tbnames, checked next.
                If (codept.iValue = "11" Or codept.iValue = "17" Or codept.iValue = "14" Or codept.iValue = "19" Or codept.iValue = "04") AndAlso tbnamem.iValue = "" Then
                    btn.MsgBox(iMessage.GetString("Content_Mandatory", New String() {"主擋名"}), btn.PgMode)
                    Exit Sub
                End If
                If (codept.iValue = "11" Or codept.iValue = "17") AndAlso tbnames.iValue = "" Then
                    btn.MsgBox(iMessage.GetString("Content_Mandatory", New String() {"身擋名"}), btn.PgMode)
                    Exit Sub
                End If
                Dim NPG As String = "apmodelg"
                ' In Add mode, a successful insert runs AddPgid and QueryAction, and the message
                ' switches the page to Edit. On an exception the page stays in Add. The session
                ' pid/pgid values are stored after the Try block, whether the insert succeeded or
                ' not.
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(panel1, btn.DataSchema)
                        AddPgid()
                        QueryAction()
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                ElseIf btn.PgMode = PageMode.Edit Then
                    Dim nd As DataRow
                    Try
                        ' db_Update returns the parent row whose child relations are updated
                        ' below. If the update or the follow-up steps throw, the handler exits and
                        ' no child rows change.
                        nd = iXmlProcess.db_Update(panel1, btn.DataSchema)
                        EditPgid()
                        QueryAction()
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                        Exit Sub
                    End Try

                    ' Every child row in the apmodelapmodelg relation gets the current pid and
                    ' codeap.
                    For Each nr As DataRow In nd.GetChildRows("apmodelapmodelg")
                        nr("pid") = pid.iValue
                        nr("codeap") = codeap.iValue
                    Next
                    ' oPid holds the earlier pid. When the user has changed it, the new pid is
                    ' also written to the field and query-field rows under each child.
                    If oPid.Value <> pid.iValue Then
                        For Each nr As DataRow In nd.GetChildRows("apmodelapmodelg")
                            nr("pid") = pid.iValue
                            For Each nr2 As DataRow In nr.GetChildRows("apmodelgapfield")
                                nr2("pid") = pid.iValue
                            Next
                            For Each nr2 As DataRow In nr.GetChildRows("apmodelgapfieldquery")
                                nr2("pid") = pid.iValue
                            Next
                        Next
                    End If
                End If
                ' The left frame reloads its list with npg=apmodelg, and ParentPage_NPG is reset
                ' to empty. This runs after a failed insert as well, because the Add branch does
                ' not exit on error.
                Dim scr As String = vbCrLf
                scr &= "parent.frames['left'].document.location.href='gen01Grid.aspx?npg=" & NPG & "';" & vbCrLf
                Page.ClientScript.RegisterStartupScript(Me.GetType, "closed", scr, True)
                Page.ClientScript.RegisterStartupScript(Me.GetType, "seteb", "ParentPage_NPG='';", True)
            ' Delete errors only show a message. Both frames still reload: the left one to the
            ' list and the right one to a fresh form (npg=newload).
            Case iButtonID.ConfirmDel 'btnDelete            <-- Do not modify.
                Dim NPG As String = "apmodelg"
                Try
                    iXmlProcess.db_Delete(panel1, btn.DataSchema)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
                Dim scr As String = vbCrLf
                scr &= "parent.frames['left'].document.location.href='gen01Grid.aspx?npg=" & NPG & "';" & vbCrLf
                scr &= "parent.frames['right'].document.location.href='gen01Form.aspx?npg=newload';" & vbCrLf
                Page.ClientScript.RegisterStartupScript(Me.GetType, "closed", scr, True)
                Page.ClientScript.RegisterStartupScript(Me.GetType, "seteb", "ParentPage_NPG='newload';", True)
        End Select
        ' Runs after either button path, unless an earlier Exit Sub skipped it.
        setGridViewAttributes()
    End Sub

#End Region

    ''' <summary>
    ''' Hdb.GenerateSQL builds query text from a gid and places it in the matching qryfilter box.
    ''' The next two handlers do the same with the bg_ and new_ controls.
    ''' </summary>
    Private Sub g_btnGenerateSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles g_btnGenerateSQL.Click
        Dim h As New Hdb
        g_qryfilter.Text = h.GenerateSQL(g_gid.iValue)
    End Sub

    Private Sub bg_btnGenerateSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bg_btnGenerateSQL.Click
        Dim h As New Hdb
        bg_qryfilter.Text = h.GenerateSQL(bg_gid.iValue)
    End Sub

    '新增批打Gid 的入口
    Private Sub new_btnGenerateSQL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles new_btnGenerateSQL.Click
        Dim h As New Hdb
        new_qryfilter.Text = h.GenerateSQL(new_gid.iValue)
    End Sub
End Class
