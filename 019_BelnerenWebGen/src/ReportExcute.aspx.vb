Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular.iFunctions
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Class ReportExcute
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the parameter table built on the first load; it is bound to the grid and disposed
    ''' straight after, so postbacks read the grid rows instead.
    ''' </summary>
    Dim dt As System.Data.DataTable
    ''' <summary>
    ''' Collects the field ids whose insert raised a ConstraintException, each followed by a comma,
    ''' e.g. "cust,dt,".
    ''' </summary>
    Dim ErrFields As String = String.Empty
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup runs only on the first request; on postback the grid and the ViewState values from
        ' this pass are reused.
        If Not IsPostBack Then
            IGridView1.Attributes("bordercolor") = "#666666"
            Me.ViewState("gid") = Request.QueryString("currentgid")
            ' The gid from the query string leads to pgid, and pgid leads to pid; both are kept in
            ' ViewState because BtnOK_Click needs them when it registers fields.
            Me.ViewState("pgid") = Belneren.Web.DataAccess.ModularService.GetPgid(Me.ViewState("gid"))
            Me.ViewState("pid") = Belneren.Web.DataAccess.ModularService.GetPid(Me.ViewState("pgid"))
            Dim groupRow As DataRow
            Dim sqlstr As String = ""
            groupRow = iXmlProvider.SelectSingleRecord("apmodelg", Me.ViewState("gid"))
            If Not groupRow Is Nothing Then
                ' The fid request value, compared in lower case, picks which stored SQL column of
                ' the group record is used: insertsql, deletesql, or qryfilter for either of the
                ' two report names.
                If Strings.LCase(Request("fid")) = "batch_insertsql" Then
                    sqlstr = groupRow("insertsql").ToString
                ElseIf Strings.LCase(Request("fid")) = "batch_deletesql" Then
                    sqlstr = groupRow("deletesql").ToString
                ElseIf Strings.LCase(Request("fid")) = "report_qryfilter" Or Strings.LCase(Request("fid")) = "reportquery_qryfilter" Then
                    sqlstr = groupRow("qryfilter").ToString
                End If
            End If
            groupRow = Nothing
            ' An empty SQL text covers both a missing group record and an unmatched fid; the page
            ' shows the two localized reasons and closes the window.
            If sqlstr = "" Then
                Dim jscript As String = "alert('Ex." + "\n" + "1." + iMessage.GetString("NotSettingSql") + "\n" + "2." + iMessage.GetString("NotSave") + "');window.close();"
                Me.ClientScript.RegisterStartupScript(GetType(String), "closed", jscript, True)
                Exit Sub
            End If

            ' The chosen SQL template is kept in ViewState so the OK postback runs the same text
            ' without reading the group record again.
            Me.ViewState("SQLstr") = sqlstr
            IGridView1.Columns(0).HeaderText = iMessage.GetString("ReportHead_parameter")
            IGridView1.Columns(1).HeaderText = iMessage.GetString("ReportHead_parametervalue")
            dt = New System.Data.DataTable("RE")
            dt.Columns.Add(New System.Data.DataColumn("fid", GetType(System.String)))
            dt.Columns.Add(New System.Data.DataColumn("fvalue", GetType(System.String)))
            Dim dr As DataRow
            Dim eles(), ele, fname As String
            ' Parameters are found by splitting on "@@": a fragment that contains "#" gives the
            ' name before its first "#". For "a=@@cust# and b=@@dt#s", the fragment "cust# and b="
            ' yields "cust", and "dt#s" is skipped because it ends with "#s".
            eles = Split(sqlstr, "@@")
            For Each ele In eles
                If ele.IndexOf("#") > -1 AndAlso Not Trim(ele).EndsWith("#s") Then
                    ' A name already in the table is not added again, so each parameter gets one
                    ' grid row even if it appears several times.
                    If dt.Select("fid='" + Trim(Split(ele, "#")(0)) + "'").Length = 0 Then
                        dr = dt.NewRow
                        fname = Trim(Split(ele, "#")(0))
                        dr("fid") = fname
                        dr("fvalue") = ""
                        dt.Rows.Add(dr)
                    End If
                End If
            Next
            IGridView1.DataSource = dt
            IGridView1.DataBind()
            dt.Dispose()
        End If
    End Sub

    Protected Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' With no gid in ViewState, nothing is registered or run.
        If Me.ViewState("gid") <> "" Then

            Dim nameValues As New System.Collections.Specialized.NameValueCollection
            Dim sqlstr, realsql As String
            sqlstr = ""
            realsql = ""

            Dim porderg As Integer = 0
            Try
                ' The starting order number is the highest porderg already stored for this gid. If
                ' the lookup throws, porderg stays 0; that includes an empty result, where
                ' indexing row 0 fails.
                Dim queryFields As DataRow() = iXmlProvider.SelectRecords("apfieldquery", "gid='" & Me.ViewState("gid") & "'", "porderg desc")
                If Not queryFields Is Nothing Then
                    porderg = queryFields(0)("porderg")
                End If
                queryFields = Nothing
            Catch ex As Exception

            End Try


            ' Each grid row gives a parameter name from its first cell and the typed value from
            ' its fvalue text box; every pair goes into nameValues for the SQL substitution.
            For Each exerow As GridViewRow In IGridView1.Rows
                Dim ctlKey As iTextBox = exerow.FindControl("fvalue")
                Dim key As String = Trim(exerow.Cells(0).Text)
                nameValues.Add(key, ctlKey.iValue)
                If key <> "" And Not IsDBNull(key) Then
                    ' Each non-empty parameter moves the order on by 10, so with a stored maximum
                    ' of 30 the next two parameters get 40 and 50. Only names not yet in
                    ' apfieldquery are registered, and they are always typed "string".
                    porderg = porderg + 10
                    sqlstr = sqlstr & IIf(sqlstr = "", "'" + key + "'", ",'" + key + "'")
                    If iXmlProvider.SelectRecords("apfieldquery", "gid='" & Me.ViewState("gid") & "' and fid='" & key & "'").Length = 0 Then
                        Me.apfieldParameters(Me.ViewState("pid"), Me.ViewState("pgid"), Me.ViewState("gid"), key, "string", porderg)
                    End If
                End If
            Next
            Dim conn As BaseDataProvider
            conn = DbSelector.GetDbClass
            Dim reader As System.Data.IDataReader = Nothing
            Try
            ' GetRealSql is given the saved template and the entered values, and its result is the
            ' SQL that runs; only the reader's schema is used here, not its rows.
            realsql = GetRealSql(Me.ViewState("SQLstr"), nameValues)

            reader = conn.GetDataReader(realsql)
            Dim fidType As String = ""

            Dim fnames As String = ""
            ' The model's codept picks the follow-up. "15" registers nothing, "22" syncs the Excel
            ' setup tables, and any other value registers the result columns in apfield.
            Dim modelcodept As String = Belneren.Web.DataAccess.ModularService.GetApModel(Me.ViewState("pgid"))("codept")
            If modelcodept <> "15" And modelcodept <> "22" Then
                porderg = 0
                sqlstr = ""
                ' The order number restarts at 0 here, so result columns get 10, 20, 30 and so on
                ' in reader order, whatever the parameter numbers were.
                For i As Integer = 0 To reader.FieldCount - 1
                    porderg = porderg + 10
                    Dim fid As String = reader.GetName(i).ToString
                    If fid <> "" And Not IsDBNull(fid) Then
                        sqlstr = sqlstr & fid + ","
                        fidType = fidType & reader.GetFieldType(i).ToString + ","
                        If iXmlProvider.SelectRecords("apfield", "gid='" & Me.ViewState("gid") & "' and fid='" & fid & "'").Length = 0 Then
                            ' The CLR type name of each column, e.g. "System.Decimal", is passed
                            ' on so apfieldContent can map it to a field type code.
                            Me.apfieldContent(Me.ViewState("pid"), Me.ViewState("pgid"), Me.ViewState("gid"), fid, reader.GetFieldType(i).ToString, porderg)
                        End If
                    End If
                Next
            End If
            ' The reader must be closed before the same connection runs the next command.
            reader.Close()

            ' sqlstr is reused to hold the query listing the fids already set up in apexcelsetb
            ' for this pgid.
            sqlstr = "select fid from apexcelsetb where pgid='" & SqlText(Me.ViewState("pgid")) & "'"
            Dim fids As New ArrayList
            If modelcodept = "22" Then
                reader = conn.GetDataReader(sqlstr)
                While reader.Read
                    fids.Add(reader(0))
                End While
                reader.Close()

                ' The report SQL runs again because the first reader is closed; only its column
                ' names and types are read.
                realsql = GetRealSql(Me.ViewState("SQLstr"), nameValues)
                reader = conn.GetDataReader(realsql)
                porderg = 0
                sqlstr = ""
                fidType = ""
                Dim comsqls As New ArrayList
                Dim fname As String = ""
                For i As Integer = 0 To reader.FieldCount - 1
                    porderg = porderg + 10
                    fname = reader.GetName(i).ToString
                    sqlstr = sqlstr + fname + ","
                    ' fnames becomes a comma-separated list of quoted column names, e.g.
                    ' "'a','b'", for the NOT IN clause below.
                    If Not String.IsNullOrEmpty(fnames) Then
                        fnames += ","
                    End If
                    fnames = fnames & "'" & SqlText(fname) & "'"
                    fidType = fidType + reader.GetFieldType(i).ToString + ","
                    ' An apexcelsetb row is queued only for a column not already set up, with the
                    ' column name as both fid and fname and an empty excelcolx.
                    If fids.IndexOf(fname) = -1 Then
                        comsqls.Add("insert into apexcelsetb(pgid,fid,fname,excelcolx)values('" & SqlText(Me.ViewState("pgid")) & "','" & SqlText(fname) & "','" & SqlText(fname) & "','')")
                    End If
                Next
                reader.Close()
                fids = Nothing
                Dim existingcount As String = ""
                Dim pgname As String = ""
                pgname = Belneren.Web.DataAccess.ModularService.GetApModel(Me.ViewState("pgid"))("name")
                ' Without any result columns, the Excel tables are left unchanged.
                If Not String.IsNullOrEmpty(fnames) Then
                    existingcount = "select count(*) from apexcelseth where pgid='" & SqlText(Me.ViewState("pgid")) & "'"
                    ' Each Insert at index 0 goes in front of what is already queued. The final
                    ' order is the header insert or update, then the delete of columns no longer
                    ' returned, then the new column inserts, all run in one transaction.
                    comsqls.Insert(0, "delete from apexcelsetb where pgid='" + SqlText(Me.ViewState("pgid")) + "' and fid not in(" + fnames + ")")
                    Dim existingFCount As Integer = conn.ExecuteScalar(existingcount)
                    ' A missing apexcelseth header for this pgid is inserted with an empty
                    ' excelsrc; an existing one has its name and pid refreshed from the model.
                    If existingFCount = 0 Then
                        comsqls.Insert(0, "insert into apexcelseth(pgid,name,excelsrc,pid)values('" & SqlText(Me.ViewState("pgid")) & "','" + SqlText(pgname) + "','','" + SqlText(Me.ViewState("pid")) + "')")
                    Else
                        comsqls.Insert(0, "update apexcelseth set name='" + SqlText(pgname) + "',pid='" + SqlText(Me.ViewState("pid")) + "' where pgid='" + SqlText(Me.ViewState("pgid")) + "'")
                    End If
                    conn.RunSqlTransaction(comsqls)
                End If

            End If
            nameValues = Nothing

            Finally
                ' Runs on success and on error, so an open reader is closed and the connection is
                ' disposed either way.
                If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
                conn.Dispose()
            End Try
            Dim script As String
            ' The client script makes the dialog return an empty value and close. It is registered
            ' through ScriptManager so it also runs after a partial postback.
            script = " var imd = new iModalDialog();"
            script += "imd.returnValue('');" & vbNewLine
            script += "imd.close();" & vbNewLine
            ScriptManager.RegisterStartupScript(Me, GetType(String), "cl", script, True)
        End If
    End Sub

    '新增查詢條件
    Public Function apfieldParameters(ByVal pid As String, ByVal pgid As String, ByVal gid As String, ByVal fid As String, ByVal fidType As String, ByVal porderg As Integer) As String
        ' The record array has bounds 0 to 63, giving 64 slots. Slots 46 to 48 are never set and
        ' stay Nothing; slots 6 and 37 are filled after the type mapping.
        Const numrec As Integer = 63
        Dim fldrow(numrec) As Object
        Dim norm As Boolean = True
        Dim groupRow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid)

        fldrow(0) = pid
        fldrow(1) = pgid
        fldrow(2) = fid
        fldrow(3) = ""
        fldrow(4) = ""
        fldrow(5) = gid
        fldrow(7) = "01"
        fldrow(8) = "1"
        fldrow(9) = ""
        fldrow(10) = ""
        fldrow(11) = ""
        fldrow(12) = "0"
        fldrow(13) = ""
        fldrow(14) = "0"
        fldrow(15) = Nothing
        fldrow(16) = ""
        fldrow(17) = "0"
        fldrow(18) = ""
        fldrow(19) = ""
        fldrow(20) = ""
        fldrow(21) = ""
        fldrow(22) = "0"
        fldrow(23) = "0"
        fldrow(24) = ""
        fldrow(25) = ""
        fldrow(26) = ""
        fldrow(27) = ""
        fldrow(28) = ""
        fldrow(29) = ""
        fldrow(30) = "0"
        fldrow(31) = "0"
        fldrow(32) = ""
        fldrow(33) = ""
        fldrow(34) = ""
        fldrow(35) = ""
        fldrow(36) = "string"
        fldrow(38) = "1"
        fldrow(39) = ""
        fldrow(40) = ""
        fldrow(41) = ""
        fldrow(42) = ""
        fldrow(43) = "1"
        fldrow(44) = "0"
        fldrow(45) = "0"
        fldrow(49) = "0"
        fldrow(50) = ""
        fldrow(51) = ""
        fldrow(52) = "0"
        fldrow(53) = "1"
        fldrow(54) = ""
        fldrow(55) = "01"
        fldrow(56) = ""
        fldrow(57) = ""
        fldrow(58) = "0"
        fldrow(59) = ""
        fldrow(60) = "1"
        fldrow(61) = ""
        fldrow(62) = ""
        fldrow(63) = "000"

        ' CLR type names map to the code in slot 36. String, Char, Object and Guid become
        ' "string", floating and decimal types become "numeric", DateTime becomes "date", and
        ' integer types and Boolean become "int". Anything else falls back to "string".
        Select Case fidType
            Case "System.String", "System.Char", "System.Object", "System.Guid"
                fldrow(36) = "string"
            Case "System.Decimal", "System.Double", "System.Single"
                fldrow(36) = "numeric"
            Case "System.DateTime"
                fldrow(36) = "date"
            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                fldrow(36) = "int"
            Case Else
                fldrow(36) = "string"
        End Select

        fldrow(37) = fid
        fldrow(62) = fid
        ' The order number is zero-padded to three characters and cut to the last three, so 40
        ' becomes "040" and 1010 becomes "010".
        fldrow(6) = Right("000" & porderg.ToString, 3)
        fldrow(63) = Right("000" & porderg.ToString, 3)
        ' These assignments replace defaults set above; slot 43 ends up as the integer 1, not the
        ' string "1".
        fldrow(17) = "1"
        fldrow(18) = "01"
        fldrow(13) = ""
        fldrow(22) = "1"
        fldrow(23) = "0"
        fldrow(38) = "1"
        fldrow(43) = 1
        Try
            ' A ConstraintException from the insert adds the fid to ErrFields; any other failure
            ' is dropped, and the loop in BtnOK_Click carries on either way.
            iXmlProvider.AddRecord("apfieldquery", fldrow)
        Catch ex1 As System.Data.ConstraintException
            ErrFields = ErrFields & fid & ","
            norm = False
        Catch ex2 As Exception
            norm = False
        End Try

    End Function


    '新增查詢欄位
    Public Function apfieldContent(ByVal pid As String, ByVal pgid As String, ByVal gid As String, ByVal fid As String, ByVal fidType As String, ByVal porderg As Integer) As String
        ' Builds the same 64-slot layout as apfieldParameters, but writes to apfield and receives
        ' the column's real CLR type name instead of a fixed "string".
        Const numrec As Integer = 63
        Dim fldrow(numrec) As Object
        Dim norm As Boolean = True
        Dim groupRow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid)

        fldrow(0) = pid
        fldrow(1) = pgid
        fldrow(2) = fid
        fldrow(3) = ""
        fldrow(4) = ""
        fldrow(5) = gid
        fldrow(7) = "01"
        fldrow(8) = "1"
        fldrow(9) = ""
        fldrow(10) = ""
        fldrow(11) = ""
        fldrow(12) = "0"
        fldrow(13) = ""
        fldrow(14) = "0"
        fldrow(15) = Nothing
        fldrow(16) = ""
        fldrow(17) = "0"
        fldrow(18) = ""
        fldrow(19) = ""
        fldrow(20) = ""
        fldrow(21) = ""
        fldrow(22) = "0"
        fldrow(23) = "0"
        fldrow(24) = ""
        fldrow(25) = ""
        fldrow(26) = ""
        fldrow(27) = ""
        fldrow(28) = ""
        fldrow(29) = ""
        fldrow(30) = "0"
        fldrow(31) = "0"
        fldrow(32) = ""
        fldrow(33) = ""
        fldrow(34) = ""
        fldrow(35) = ""
        fldrow(36) = "string"
        fldrow(38) = "1"
        fldrow(39) = ""
        fldrow(40) = ""
        fldrow(41) = ""
        fldrow(42) = ""
        fldrow(43) = "1"
        fldrow(44) = "0"
        fldrow(45) = "0"
        fldrow(49) = "0"
        fldrow(50) = ""
        fldrow(51) = ""
        fldrow(52) = "0"
        fldrow(53) = "1"
        fldrow(54) = ""
        fldrow(55) = "01"
        fldrow(56) = ""
        fldrow(57) = ""
        fldrow(58) = "0"
        fldrow(59) = ""
        fldrow(60) = "1"
        fldrow(61) = ""
        fldrow(62) = ""
        fldrow(63) = "000"

        ' The type mapping matches apfieldParameters, e.g. "System.Int64" gives "int" and
        ' "System.Single" gives "numeric".
        Select Case fidType
            Case "System.String", "System.Char", "System.Object", "System.Guid"
                fldrow(36) = "string"
            Case "System.Decimal", "System.Double", "System.Single"
                fldrow(36) = "numeric"
            Case "System.DateTime"
                fldrow(36) = "date"
            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                fldrow(36) = "int"
            Case Else
                fldrow(36) = "string"
        End Select

        fldrow(37) = fid
        fldrow(62) = fid
        ' Slots 6 and 63 both hold the padded order, e.g. porderg 20 becomes "020".
        fldrow(6) = Right("000" & porderg.ToString, 3)
        fldrow(63) = Right("000" & porderg.ToString, 3)
        fldrow(17) = "1"
        fldrow(18) = "01"
        fldrow(13) = ""
        fldrow(22) = "1"
        fldrow(23) = "0"
        fldrow(38) = "1"
        fldrow(43) = 1
        Try
            ' Failures are handled as in apfieldParameters: a constraint clash records the fid in
            ' ErrFields, and any other error is ignored.
            iXmlProvider.AddRecord("apfield", fldrow)
        Catch ex1 As System.Data.ConstraintException
            ErrFields = ErrFields & fid & ","
            norm = False
        Catch ex2 As Exception
            norm = False
        End Try

    End Function

    Private Shared Function SqlText(ByVal value As Object) As String
        ' Doubles each apostrophe so the value can sit inside a single-quoted SQL literal, e.g.
        ' O'Neil becomes O''Neil.
        Return Replace(CStr(value), "'", "''")
    End Function

End Class
