' Drives an edit page for one apmodelg record, together with the apfield rows of that record's
' table. Page_Load loads the record into Panel1 controls through iXmlProcess, or starts a blank
' record when npg=newload. It then binds cascading lists: pid feeds pgid, and pgid feeds
' parentpage and formpage. The toolbar saves or deletes the record, then syncs apfield from the
' DeletedID and selectedValue hidden fields. GenerateTrg builds and runs a SQL Server trigger for
' the chosen columns, and Btn1 redirects to a field editor. The Session keys gen01_pid, gen01_pgid
' and gen01_gid carry the current selection into the next newload visit.
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Gen.Business

Partial Class gen01modelg
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set at the end of every request from the page type of the current pgid. It stays at its
    ''' previous value, initially empty, when the lookup throws.
    ''' </summary>
    Public CodePt As String = ""
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The same schema name is passed to db_Query, db_Insert, db_Update and db_Delete, and
            ' it also forms the Server.Transfer target after a delete.
            btn.DataSchema = "gen01modelg"
            AccessRight.SetUserRight(btn)

            ILiteral5.Key = ""


            '###############################################################################################
            ' Convert Code Begin
            '###############################################################################################
            Dim drowfg As DataRow

            Dim wherecause As String
            ' Lists are filled once here for a blank page. parentpage takes apmodelg rows of grid
            ' types g/bg and formpage takes form types f/bf, both within the current pgid, so pgid
            ' must hold its value before those two binds.
            pid.DataBind(iXmlProvider.GetDataView("approcess", wherecause, "porder asc"), True)
            wherecause = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
            parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)
            wherecause = "pgid='" & pgid.iValue & "' and (formtype='f' or formtype='bf')"
            formpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)

            ' codeap offers exactly two codes, 01 and 02. reloadg later reads the stored codeap of
            ' the apmodel row to choose between genw_fieldg and genw_fieldg3.
            Dim li As New ListItem
            li.Text = iMessage.GetString("GEN01Model_codepa01")
            li.Value = "01"
            codeap.Items.Add(li)
            li = New ListItem
            li.Text = iMessage.GetString("GEN01Model_codepa02")
            li.Value = "02"
            codeap.Items.Add(li)
            '###############################################################################################
            ' Convert Code End
            '###############################################################################################

            If Request.QueryString("npg") <> "newload" Then
                Try
                    'Call Data Schema class to load data
                    drowfg = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                    ' Btn1 is only usable for a stored record, because Btn1_Click reads apmodelg
                    ' by gid.
                    Btn1.Enabled = True
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                    Exit Sub
                End Try
                '######################################################################################
                ' Convert Code Begin
                '######################################################################################
                wherecause = "pid='" & pid.iValue & "'"
                ' pgid is rebound to the pages of the loaded pid, and the stored pgid is
                ' preselected so the dependent lists below filter on it.
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", wherecause, "porder asc"), True, iItemType.ItemIsString, CType(drowfg("pgid"), String))
                ' The process and page keys are locked once a record is loaded.
                pid.ReadOnly = True
                pgid.ReadOnly = True
                ' Filtering uses the stored pgid from the row, which matches the preselected pgid.
                wherecause = "pgid='" & drowfg("pgid") & "' and (formtype='g' or formtype='bg')"
                Dim dv As DataView = iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc")
                parentpage.DataBind(dv, True, iItemType.ItemIsString, drowfg("parentpage").ToString)

                wherecause = "pgid='" & pgid.iValue & "' and (formtype='f' or formtype='bf')"
                formpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)
                ' The stored formpage may be DBNull or absent from the list, so a failed
                ' assignment is ignored and the list keeps its default selection.
                Try
                    formpage.iValue = CType(drowfg("formpage"), String)
                Catch ex As Exception

                End Try
                dv.Dispose()

                ' otbname keeps the table name as it was when the record was loaded.
                otbname.Text = tbname.iValue
                ' These Session values let the next newload visit preselect the same process and
                ' page, as the Else branch does.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue
                ' This must follow db_Query, because the field lists depend on the tbname and gid
                ' it filled.
                BindDropDownField()

            Else
                ' For a new record, pid and pgid are restored from the previous visit. The pgid
                ' handler is called by hand so parentpage and formpage match the restored pgid.
                pid.iValue = Session("gen01_pid")
                wherecause = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", wherecause, "porder asc"), True, iItemType.ItemIsString, CType(Session("gen01_pgid"), String))
                pgid_SelectedIndexChanged(pgid, e)
                ' No record exists yet, so the field-editor redirect is disabled.
                Btn1.Enabled = False
            End If

            '#################################################################################################
            '   修改label提示
            '#################################################################################################
            If formtype.SelectedValue = "f" Or formtype.SelectedValue = "bf" Then
                ILiteral5.Key = "GEN01MODELG_FIELDPERROW"
            Else
                ILiteral5.Key = "GEN01MODELG_NUMONPAGE"
            End If
            '###############################################################################################
            ' Convert Code End
            '###############################################################################################
        End If
        ' This runs on postbacks too, so CodePt always reflects the pgid currently selected.
        Try
            CodePt = ModularService.GetPageType(pgid.iValue)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only a parentg of genw_fieldg has an effect. It registers a startup script that points the
    ''' parent's leftw frame at genw_fieldg when the apmodel row has codeap 01, and at genw_fieldg3
    ''' otherwise. The other listed cases do nothing.
    ''' </summary>
    Private Sub reloadg()
        '### 根据父页面重新加载left frame############
        Dim drowm As DataRow = iXmlProvider.SelectSingleRecord("apmodel", Request("pgid"))
        Dim parentpage As String
        parentpage = Request("parentg")
        Select Case parentpage
            Case "genw_fieldg"
                Dim iStartupScript As String
                iStartupScript = "<script language='javascript'>" & vbCrLf
                If drowm("codeap") = "01" Then
                    iStartupScript = iStartupScript & "parent.frames.leftw.document.location.href='genw_fieldg.aspx?pid=" & pid.iValue & "&pgid=" & pgid.iValue & "';" & vbCrLf
                Else
                    iStartupScript = iStartupScript & "parent.frames.leftw.document.location.href='genw_fieldg3.aspx?pid=" & pid.iValue & "&pgid=" & pgid.iValue & "';" & vbCrLf
                End If
                iStartupScript = iStartupScript & "</script>" & vbCrLf
                Page.ClientScript.RegisterStartupScript(GetType(String), "reloadrole", iStartupScript)
            Case "genw_modelg1", "genw_modelg1g"
            Case "genw_gen01g"
        End Select
    End Sub

    ''' <summary>
    ''' Cascade: the pgid list is rebuilt for the new pid, then parentpage and formpage are rebuilt
    ''' for whatever pgid is selected after that rebind.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles pid.SelectedIndexChanged
        Dim wherecause As String

        wherecause = "pid='" & pid.iValue & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", wherecause, "porder asc"), True, iItemType.ItemIsString)
        wherecause = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
        parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)
        wherecause = "pgid='" & pgid.iValue & "' and (formtype='f' or formtype='bf')"
        formpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)
    End Sub

    ''' <summary>
    ''' Fills fid with table columns not yet registered in apfield for this gid, and fid2 with the
    ''' apfield rows already registered (codeft other than 06). Both lists are cleared first, so any
    ''' failure while reading columns leaves them empty.
    ''' </summary>
    Private Sub BindDropDownField()
        fid.Items.Clear()
        fid2.Items.Clear()
        Dim da As BaseDataProvider = DbSelector.GetDbClass

        Dim drowfd As DataRow
        Dim dt As DataTable
        Dim dt1 As DataTable
        Dim tbsql As String = ""
        ' Each branch yields the columns fid and fname, where fname is "label(column)". SQL Server
        ' takes the label from fn_apcol, falling back to the column id. MySQL takes it from the
        ' column comment, or the column name when the comment is empty.
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.sqlserver
                tbsql = "Select f.fid,isnull(f.fname,f.fid)+'('+f.fid+')' as fname from fn_apcol('" & Replace(tbname.iValue, "'", "''") & "') f "
            Case DbSelector.DBType.mysql
                tbsql = "select column_name as fid,concat(case when column_comment='' then column_name else column_comment end,'(',column_name,')') as fname " _
    & " from information_schema.COLUMNS where table_name='" & Replace(tbname.iValue, "'", "''") & "'"

        End Select
        Try
            ' PostgreSQL reads column names from a schema-only table. The label comes from the
            ' same naming used when AddApmodeg stores the fields, so fid and fid2 texts agree.
            If DbSelector.DataBaseType = DbSelector.DBType.PgSql Then
                '欄位取自資料表結構,名稱同 AddApmodeg 存入的
                dt = New DataTable
                dt.Columns.Add("fid")
                dt.Columns.Add("fname")
                For Each dc As DataColumn In da.GetDataTableSchemaOnly(tbname.iValue).Columns
                    dt.Rows.Add(dc.ColumnName, Business.AddApmodeg.GetFieldName(dc.ColumnName, tbname.iValue) & "(" & dc.ColumnName & ")")
                Next
            Else
                dt = da.GetDataTable(tbsql)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        
        dt1 = New DataTable
        dt1.Columns.Add(New DataColumn("fid", GetType(String)))
        dt1.Columns.Add(New DataColumn("fname", GetType(String)))
        Dim dv As DataView = iXmlProvider.GetDataView("apfield", "gid='" & gid.iValue & "' and codeft<>'06'", "porder asc")

        If dv IsNot Nothing Then
            ' apfield is keyed by (fid, gid), and columns whose key already exists are left out.
            ' Example: table columns a, b and c with b registered for this gid give fid the
            ' entries a and c.
            Dim key(1) As Object
            For Each drow As DataRow In dt.Rows
                key(0) = drow(0)
                key(1) = gid.iValue
                If iXmlProvider.SelectSingleRecord("apfield", key) Is Nothing Then
                    drowfd = dt1.NewRow
                    drowfd.Item(0) = drow(0)
                    drowfd.Item(1) = drow(1)
                    dt1.Rows.Add(drowfd)
                End If
            Next
        Else
            ' Without an apfield view, every table column is offered.
            For Each drow As DataRow In dt.Rows
                drowfd = dt1.NewRow
                drowfd.Item(0) = drow(0)
                drowfd.Item(1) = drow(1)
                dt1.Rows.Add(drowfd)
            Next
        End If

        fid.DataSource = New DataView(dt1)
        fid.DataBind()
        ' SelectedIndex -1 leaves both lists with nothing selected after binding.
        fid.SelectedIndex = -1

        If dv Is Nothing Then
            fid2.Items.Clear()
        Else
            fid2.DataSource = dv
            fid2.DataBind()
            fid2.SelectedIndex = -1
            Dim li As ListItem
            ' The field id is appended in parentheses so fid2 entries match the "label(column)"
            ' form used in fid.
            For Each li In fid2.Items
                li.Text = li.Text & "(" & li.Value & ")"
            Next
        End If
    End Sub
    ''' <summary>
    ''' Deletions from the comma-separated DeletedID hidden field are applied first, each by key
    ''' (field id, gid). After that, the comma-separated selectedValue ids are passed to
    ''' AddApmodeg.apfieldSaveSel. The lists are rebound at the end to reflect both steps.
    ''' </summary>
    Private Sub apfieldSave()
        Dim retstr As String
        Dim key(1) As Object
        '--- Save deleted value
        Dim FIDArray() As String
        If DeletedID.Value.Trim <> "" Then
            FIDArray = Split(DeletedID.Value, ",")
            For Each sValue As String In FIDArray
                key(0) = sValue
                key(1) = gid.iValue
                iXmlProvider.DeleteRecord("apfield", key)
            Next
        End If
        '=== Save Select Value
        If selectedValue.Value.Trim <> "" Then

            retstr = Business.AddApmodeg.apfieldSaveSel(pid.iValue, pgid.iValue, gid.iValue, tbname.iValue, selectedValue.Value.Split(","c), "0")
            ' A non-empty return value is treated as a message for the user. It is escaped with
            ' JavaScriptStringEncode before being placed in the alert literal.
            If retstr <> "" Then Page.ClientScript.RegisterClientScriptBlock(GetType(String), "errscript", "<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(retstr) & "')</script>")
        End If
        BindDropDownField()
    End Sub

    ''' <summary>
    ''' Changing the table name changes which columns exist, so both field lists are rebuilt.
    ''' </summary>
    Private Sub tbname_TextChanged(sender As Object, e As EventArgs) Handles tbname.TextChanged
        BindDropDownField()
    End Sub

    ''' <summary>
    ''' The editor is chosen from the stored formtype and the page type of the record's pgid. Type g
    ''' with page type 19 goes to gen09fieldg, bg with 17 to gen09fieldgf, f or bf to gen01fieldf,
    ''' and anything else to gen01fieldg. Example: bg with page type 19 falls through to
    ''' gen01fieldg.
    ''' </summary>
    Private Sub Btn1_Click(sender As Object, e As EventArgs) Handles Btn1.Click

        Dim drow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid.iValue)
        Dim codept As String = ModularService.GetPageType(drow("pgid"))
        Dim sValue As String
        sValue = "gen01fieldg.aspx?npg=newload"
        Dim myFormtype As String
        myFormtype = drow("formtype").ToString
        If myFormtype = "g" Then
            If codept = "19" Then
                sValue = "gen09fieldg.aspx?npg=newload"
            Else
                sValue = "gen01fieldg.aspx?npg=newload"
            End If
        ElseIf myFormtype = "bg" Then
            If codept = "17" Then
                sValue = "gen09fieldgf.aspx?npg=newload"
            Else
                sValue = "gen01fieldg.aspx?npg=newload"
            End If
        ElseIf myFormtype = "f" OrElse myFormtype = "bf" Then
            sValue = "gen01fieldf.aspx?npg=newload"
        End If
        Response.Redirect(sValue)
    End Sub

    Private Sub btnGenerateSQL_Click(sender As Object, e As EventArgs) Handles btnGenerateSQL.Click
        Dim hdb As New Belneren.Web.Modular.Hdb
        ' The generated SQL for the current gid text replaces whatever qryfilter held.
        qryfilter.Text = hdb.GenerateSQL(gid.Text)
    End Sub

    ''' <summary>
    ''' parentpage and formpage are refreshed so they only offer pages of the newly chosen pgid.
    ''' </summary>
    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pgid.SelectedIndexChanged
        Dim wherecause As String
        wherecause = "pgid='" & pgid.iValue & "' and (formtype='g' or formtype='bg')"
        parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)
        wherecause = "pgid='" & pgid.iValue & "' and (formtype='f' or formtype='bf')"
        formpage.DataBind(iXmlProvider.GetDataView("apmodelg", wherecause, "gid asc"), True)
    End Sub

    Private Sub fid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles fid.SelectedIndexChanged
    End Sub
    Protected Sub GenerateTrigger_Click(sender As Object, e As EventArgs) Handles GenerateTrigger.Click
        GenerateTrg()

    End Sub
    ''' <summary>
    ''' Builds a SQL Server trigger named tri_&lt;table&gt;, which declares one variable per
    ''' selected column. For each cursor row over inserted and/or deleted, it runs the user SQL with
    ''' those variables filled. The steps are checked in order: edit mode, an existing trigger, at
    ''' least one event, and at least one SQL body.
    ''' </summary>
    Private Sub GenerateTrg()
        If btn.PgMode <> PageMode.Edit Then
            btn.MsgBox("叫玂" & ChrW(&HE6D9) & ChrW(&HE09E) & ChrW(&HE6A7) & "砞﹚Behavior", PageMode.Edit)
            Exit Sub
        End If
        Dim traName As String = "tri_" & tbname.iValue

        Dim sql As String
        sql = " "

        sql = sql & "SELECT count(*) FROM sysobjects "
        sql = sql & " WHERE name = N'" & Replace(traName, "'", "''") & "' AND type = 'TR'"
        Dim da As BaseDataProvider = DbSelector.GetDbClass
        ' If a trigger of that name already exists in sysobjects, the method returns without
        ' creating or replacing it and without a message.
        If da.ExecuteScalar(sql) > 0 Then
            da.Disconnect()
            Exit Sub
        End If

        Dim strTrigerMode As String = ""
        Dim strField As String = ""
        Dim strParameter As String = ""
        If afterinsert.iValue = "1" Then strTrigerMode = strTrigerMode & "Insert,"
        If afterupdate.iValue = "1" Then strTrigerMode = strTrigerMode & "Update,"
        If afterdelete.iValue = "1" Then strTrigerMode = strTrigerMode & "Delete,"
        If strTrigerMode = "" Then
            btn.MsgBox(ChrW(&HE790) & "ぶ璶匡拒" & ChrW(&HE5E6) & "贺Behavior", PageMode.Edit)
            Exit Sub
        End If
        ' The trailing comma is dropped, for example "Insert,Update," becomes "Insert,Update".
        strTrigerMode = Left(strTrigerMode, Len(strTrigerMode) - 1)
        If Trim(insertsql.iValue) = "" And Trim(deletesql.iValue) = "" Then
            btn.MsgBox("请先设定要生成的SQL语句", PageMode.Edit)
            Exit Sub
        End If

        Dim sBuliderTrg As System.Text.StringBuilder = New System.Text.StringBuilder
        sBuliderTrg.Append("Create Trigger " & QuoteName(traName) & " On dbo." & QuoteName(tbname.iValue) & vbNewLine)

        sBuliderTrg.Append(" For " & strTrigerMode & vbNewLine)
        sBuliderTrg.Append(" AS " & vbNewLine)
        Dim codeFieldLenth As Integer = 0
        Dim codeType As String
        Dim dtTmp As DataTable = da.GetDataTableSchemaOnly(tbname.iValue)
        Dim myrow As Int32 = 1
        For Each dc As DataColumn In dtTmp.Columns
            ' Both sides are wrapped in commas so only whole names match. Example: selectedValue
            ' "a,bc" gives ",a,bc,", which does not contain ",b,", so column b is skipped.
            If ("," & selectedValue.Value & ",").IndexOf("," & dc.ColumnName & ",") > -1 Then
                codeType = ""
                ' For DataColumn, MaxLength is -1 when no length is known. The Else case below
                ' maps that, or Int32.MaxValue, to nvarchar(255).
                codeFieldLenth = dc.MaxLength
                Select Case dc.DataType.ToString
                    Case "System.Int16", "System.Int32", "System.Int64"
                        codeType = "int"
                    Case "System.Single"
                        codeType = "float"
                    Case "System.Double"
                        codeType = "float"
                    Case "System.Decimal"
                        codeType = "decimal(15,4)"
                    Case "System.DateTime"
                        codeType = "datetime"
                    Case "System.Char"
                        codeType = "char(" & codeFieldLenth.ToString & ")"
                    Case Else
                        If codeFieldLenth = Int32.MaxValue Or codeFieldLenth < 0 Then
                            codeType = "nvarchar(255)"
                        Else
                            codeType = "nvarchar(" & codeFieldLenth.ToString & ")"
                        End If
                End Select
                If codeType <> "text" Then
                    ' The variable name is padded to 50 characters so the types line up in the
                    ' generated script.
                    sBuliderTrg.Append(" declare @" & Left(dc.ColumnName & Space(50), 50) & codeType & vbNewLine)
                    If strField <> "" Then
                        strField = strField & ","
                    End If
                    If strParameter <> "" Then
                        strParameter = strParameter & ","
                    End If
                    strField = strField & dc.ColumnName
                    strParameter = strParameter & "@" & dc.ColumnName
                    ' myrow starts at 1 and rises once per column, so it reaches 6 after five
                    ' columns. It then wraps both lists onto a new line indented 16 spaces and
                    ' resets, giving five names per line.
                    myrow = myrow + 1
                    If (myrow Mod 6) = 0 Then
                        strField = strField & vbNewLine & Space(16)
                        strParameter = strParameter & vbNewLine & Space(16)
                        myrow = 1
                    End If
                End If
            End If
        Next
        dtTmp.Dispose()

        Dim Sinserted As String = ""
        ' In SQL Server, inserted holds the new rows for INSERT and UPDATE. The cursor walks them
        ' one row at a time so the user SQL sees single-row variables.
        If insertsql.iValue <> "" Then
            sBuliderTrg.Append(vbNewLine)
            Sinserted = QuoteName("cur_inserted_" & tbname.iValue)
            sBuliderTrg.Append("declare " & Sinserted & " cursor for " & vbNewLine)
            ' strField and strParameter were built in the same column order, so FETCH INTO assigns
            ' each column to its own variable.
            sBuliderTrg.Append(Space(10) & "select " & strField & " from inserted" & vbNewLine)
            sBuliderTrg.Append("open " & Sinserted & vbNewLine)
            sBuliderTrg.Append("fetch next from " & Sinserted & " into " & vbNewLine)
            sBuliderTrg.Append(Space(10) & Space(6) & strParameter & vbNewLine)
            sBuliderTrg.Append("While(@@FETCH_STATUS=0)" & vbNewLine)
            sBuliderTrg.Append("Begin" & vbNewLine)
            sBuliderTrg.Append(Space(10) & "--*******User Define SQL Statement Begin*********" & vbNewLine)
            sBuliderTrg.Append(Space(10) & insertsql.iValue & vbNewLine)
            sBuliderTrg.Append(Space(10) & "--*******User Define SQL Statement End***********" & vbNewLine)
            sBuliderTrg.Append(Space(10) & "fetch next from " & Sinserted & " into " & vbNewLine)
            sBuliderTrg.Append(Space(10) & Space(6) & strParameter & vbNewLine)
            sBuliderTrg.Append("End" & vbNewLine)
            sBuliderTrg.Append("close " & Sinserted & vbNewLine)
            sBuliderTrg.Append("deallocate " & Sinserted & vbNewLine)
        End If
        Dim Sdeleted As String = ""
        ' In SQL Server, deleted holds the old rows for DELETE and UPDATE. This block mirrors the
        ' inserted one with its own cursor name.
        If deletesql.iValue <> "" Then
            sBuliderTrg.Append(vbNewLine)
            Sdeleted = QuoteName("cur_deleted_" & tbname.iValue)
            sBuliderTrg.Append("declare " & Sdeleted & " cursor for " & vbNewLine)
            sBuliderTrg.Append(Space(10) & "select " & strField & " from deleted" & vbNewLine)
            sBuliderTrg.Append("open " & Sdeleted & vbNewLine)
            sBuliderTrg.Append("fetch next from " & Sdeleted & " into " & vbNewLine)
            sBuliderTrg.Append(Space(10) & Space(6) & strParameter & vbNewLine)
            sBuliderTrg.Append("While(@@FETCH_STATUS=0)" & vbNewLine)
            sBuliderTrg.Append("Begin" & vbNewLine)
            sBuliderTrg.Append(Space(10) & "--*******User Define SQL Statement Begin*********" & vbNewLine)
            sBuliderTrg.Append(Space(10) & deletesql.iValue & vbNewLine)
            sBuliderTrg.Append(Space(10) & "--*******User Define SQL Statement End***********" & vbNewLine)
            sBuliderTrg.Append(Space(10) & "fetch next from " & Sdeleted & " into " & vbNewLine)
            sBuliderTrg.Append(Space(10) & Space(6) & strParameter & vbNewLine)
            sBuliderTrg.Append("End" & vbNewLine)
            sBuliderTrg.Append("close " & Sdeleted & vbNewLine)
            sBuliderTrg.Append("deallocate " & Sdeleted & vbNewLine)
        End If
        Try
            da.ExecuteSQL(sBuliderTrg.ToString)
        Catch ex As Exception
            ' When an inner exception is present, its message is shown in place of the outer
            ' wrapper's. The Finally block disconnects whether or not the script ran.
            Dim myexp As Exception = If(ex.InnerException, ex)
            btn.MsgBox(myexp.Message, PageMode.Edit)

        Finally
            da.Disconnect()
        End Try
    End Sub
    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket, for example a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function QuoteName(ByVal name As String) As String
        Return "[" & name.Replace("]", "]]") & "]"
    End Function
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                ' Grid-type records copy isedit into isupd before the panel is saved.
                If formtype.iValue = "g" Then isupd.iValue = isedit.iValue
                ' A failed insert or update leaves the Select through Exit Select, which skips
                ' apfieldSave. The frame-refresh script below still runs.
                If btn.PgMode = PageMode.Add Then
                    Try
                        'Call Data Schema class to save data
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        ' After a first save, the new keys are remembered for the next newload
                        ' visit.
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                        Exit Select
                    End Try
                ElseIf btn.PgMode = PageMode.Edit Then

                    Try
                        'Call Data Schema class to save data
                        iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                        Exit Select
                    End Try
                End If
                ' Field changes are written only after the model record saved successfully.
                apfieldSave()
            Case iButtonID.ConfirmDel
                Try
                    'Call Data Schema class to delete data
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' After a delete, the page is reopened blank in newload mode.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try

        End Select
        ' This runs after every toolbar click. If the parent holds a frame named right, the script
        ' reloads the parent's left frame with the apfield grid, and reloadg may then repoint
        ' leftw.
        Dim iStartupScript As String
        iStartupScript = "<script language='javascript'>" & vbCrLf
        iStartupScript = iStartupScript & "for(var i=0;i<parent.frames.length;i++){if(parent.frames(i).name=='right')"
        iStartupScript = iStartupScript & "{parent.frames.left.document.location.href='gen01Grid.aspx?npg=apfield';}}" & vbCrLf
        iStartupScript = iStartupScript & "</script>" & vbCrLf
        Page.ClientScript.RegisterStartupScript(GetType(String), "closed", iStartupScript)
        reloadg()
    End Sub
   
End Class
