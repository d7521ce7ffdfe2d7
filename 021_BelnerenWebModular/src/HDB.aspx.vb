Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports Belneren.Web.Modular.WriteForm2Grid
Imports Belneren.Web.CacheService
Imports System.Web.UI.WebControls.WebControl

Partial Public Class Hdb : Implements IDisposable

#Region " Method "

#Region " Private Methods "
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Builds the export grid's columns from the page's field rows in "porder" order, adding one
    ''' bound column for each field whose IsPrint is "1"; throws when the grid has no field rows at
    ''' all.
    ''' </summary>
    Public Sub GenerateExcelGrid(ByVal ExcelGrid As DataGrid)

        Dim ModularType As String = ModularService.GetPageType(Me.Pgid)
        Dim id As String, rows As DataRow(), apmodelg As DataRow, datatextl As String
        Dim fname As String, fieldtype As String, ishplink As String
        Dim IsDisplay As String, IsPrint As String, precision As String, Separator As String
        Dim TableName As String
        Dim Title3 As String
        rows = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Me.Gid & "'", "porder asc")
        apmodelg = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)

        TableName = ModularService.GetTableName(Gid)
        'Bind DataGrid
        Dim ecolumn As BoundColumn
        ExcelGrid.AutoGenerateColumns = False
        ExcelGrid.AllowPaging = False

        Dim qryfilter As String
        If apmodelg IsNot Nothing Then
            qryfilter = apmodelg("qryfilter")
            If qryfilter = "" Then
                qryfilter = GenerateGridSQL(Me.Gid)
            End If
        End If
        ' An empty field list ends in the "NoVisibleColumn" message exception rather than a grid
        ' with no columns.
        If rows.Length <> 0 Then
            Dim apmodel As DataRow = ModularService.GetApModel(Me.Pgid)
            ExcelGrid.Caption = iMessage.GetTitle(apmodel.Item("titlekey"), apmodel.Item("name"))
            apmodel = Nothing
            For Each row As DataRow In rows
                apmodelg = row
                id = row("fid")
                ishplink = row.Item("ishplink")
                fieldtype = row.Item("fieldtype")
                ' Only grid-type forms on pages of type "19" take the name and title from the "g"
                ' variant columns (extbnameg, titlekey2, fnameg); every other case uses extbname,
                ' titlekey1 and fname.
                If Me.FormType = "g" And ModularType = "19" Then
                    fname = Trim(CType(row.Item("extbnameg"), String))
                    Title3 = iMessage.GetTitle(row.Item("titlekey2"), row.Item("fnameg"))
                Else
                    fname = Trim(CType(row.Item("extbname"), String))
                    Title3 = iMessage.GetTitle(row.Item("titlekey1"), row.Item("fname"))
                End If
                datatextl = CType(row.Item("DataTextl"), String)
                IsDisplay = row.Item("isdisplay")
                IsPrint = row.Item("IsPrint")

                precision = row.Item("precision")
                Separator = row.Item("separator") '20071126

                If IsPrint = "1" Then
                    ecolumn = New BoundColumn
                    ecolumn.HeaderText = Title3

                    ' The bound field name follows the alias used in the grid query: for fname
                    ' "dbo.cust c" and DataTextl "name", Split on the space gives "c", so the
                    ' field is "c_name"; for fname "cust" it is "cust_name". Without both values
                    ' the raw fid is used.
                    If fname <> "" And datatextl <> "" Then
                        If fname.IndexOf(" ") > -1 Then
                            ecolumn.DataField = Split(fname, " ")(1) & "_" & datatextl
                        Else
                            ecolumn.DataField = fname & "_" & datatextl


                        End If
                    Else
                        ecolumn.DataField = id
                    End If
                    If fieldtype = "numeric" Or fieldtype = "money" Or fieldtype = "int" Or fieldtype = "idy" Or fieldtype = "intmoney" Then
                        ' "#,###" groups thousands with no decimals, so 1234567 shows as
                        ' "1,234,567" and zero shows as an empty cell; "N" uses the current
                        ' culture's default number format.
                        If fieldtype = "int" OrElse fieldtype = "intmoney" Then
                            ecolumn.DataFormatString = "{0:#,###}"
                        ElseIf fieldtype = "money" Then
                            ecolumn.DataFormatString = "{0:N}"
                        Else
                            ' Other numeric and idy types take their pattern from the field's
                            ' precision and separator settings.
                            ecolumn.DataFormatString = iFunctions.GetDataGridFormatString(precision, Separator)
                        End If
                        ecolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                    ElseIf fieldtype = "date" Then
                        ecolumn.DataFormatString = "{0:yyyy/MM/dd}"
                    End If

                    ExcelGrid.Columns.Add(ecolumn)
                End If
            Next
        Else
            Throw New Exception(iMessage.GetString("NoVisibleColumn"))
        End If
    End Sub

    ''' <summary>
    ''' Turns the grid's "delcondition" setting into a SQL expression that yields 'disabled' for a
    ''' row when the assembled condition text is non-empty and '' otherwise; tokens are separated by
    ''' "@@" and tagged by their suffix.
    ''' </summary>
    Friend Function GetGridDisabledSQL(ByVal MainTable As String) As String
        Dim varr() As String, v As String, apmodelg As DataRow
        apmodelg = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)
        Dim delcon As String = ""
        If Not IsDBNull(apmodelg.Item("delcondition")) Then
            delcon = apmodelg.Item("delcondition")
        End If
        Dim r As String = ""

        delcon = Trim(delcon)

        If delcon <> "" Then
            Try

                ' A leading "select" is removed together with the one character after it, so
                ' "select status#r" becomes "status#r".
                If Left(delcon, 6).ToLower = "select" Then delcon = Right(delcon, Len(delcon) - 7)
                varr = Split(delcon, "@@")

                For Each v In varr

                    ' For a "#r" token on a "g" form the token becomes a column of MainTable. On a
                    ' "bg" form a matching query-string value replaces it, with outer quotes
                    ' removed and inner quotes doubled; without one it falls back to the column.
                    ' Other form types add nothing for it.
                    If v.EndsWith("#r") Then
                        If Me.FormType = "g" Then
                            r = r & MainTable & "." & Split(v, "#")(0)
                        ElseIf Me.FormType = "bg" Then
                            If HttpContext.Current.Request.QueryString(Split(v, "#")(0)) Is Nothing Then
                                r = r & MainTable & "." & Split(v, "#")(0)
                            Else
                                Dim str As String = HttpContext.Current.Request.QueryString(Split(v, "#")(0))

                                If Left(str, 1) = "'" Then str = Right(str, Len(str) - 1)
                                If Right(str, 1) = "'" Then str = Left(str, Len(str) - 1)
                                r = r & "'" & str.Replace("'", "''") & "'"
                            End If
                        End If
                    ElseIf v.EndsWith("#s") Then
                        ' A "#s" token is replaced by the quoted user-profile item of that name.
                        r = r & "'" & Convert.ToString(UserProfile.Items(Split(v, "#")(0))).Replace("'", "''") & "'"
                    Else
                        ' Any other token is literal SQL text; it is trimmed and one outer quote
                        ' on each side is removed.
                        v = Trim(v)
                        If Left(v, 1) = "'" Then v = Right(v, Len(v) - 1)
                        If Right(v, 1) = "'" Then v = Left(v, Len(v) - 1)
                        r = r & v
                    End If
                Next
                ' With MainTable "t" on a "g" form, "status#r@@" gives "(case when (t.status)<>''
                ' then 'disabled' else '' end)"; the empty token after the last "@@" adds nothing.
                r = "(case when (" & r & ")<>'' then 'disabled' else '' end)"
            Catch ex As Exception

            End Try
        End If
        ' An empty result becomes the literal '' so the caller always receives a usable SQL value.
        If r.Trim = "" Then r = "''"
        Return r
    End Function

#End Region

    ''' <summary>
    ''' Copies this page's grid context onto the provider returned by iSelector.GetDbClass and
    ''' delegates SQL generation to it; the properties must be set before the provider's
    ''' GenerateGridSQL is called.
    ''' </summary>
    Function GenerateGridSQL(ByVal _Gid As String) As String
        Dim f As iProvider = iSelector.GetDbClass()
        f.Gid = Me.Gid
        f.Grid = Me.Grid
        f.GridView = Me.GridView
        f.QueryWindowType = Me.QueryWindowType
        f.RequestValue = Me.RequestValue
        f.DataPanel = Me.DataPanel
        f.FormTable = Me.FormTable
        Return f.GenerateGridSQL(_Gid)

    End Function


    Function GenerateSQL(ByVal _Gid As String) As String '用于替换grid的spname 主要用在firefox
        Dim cmdText As String = GenerateGridSQL(_Gid)
        Dim sql As String = ""
        Dim varr As String()
        Dim vitem As String
        Dim sitem As String
        For Each vitem In Split(cmdText, "@@")
            sitem = vitem
            vitem = Trim(vitem)
            ' Only the "#single" suffix is matched case-insensitively; the other operator suffixes
            ' must appear in lower case.
            If vitem.ToLower.EndsWith("#single") Then
                varr = Strings.Split(vitem, "#")
                ' A type of "str" wraps the placeholder in quotes; other types leave it bare.
                If varr(2) = "str" Then
                    sql = sql & varr(1) & "." & Trim(varr(0)) & "='@@" & Trim(varr(0)) & "#r@@' "
                Else
                    sql = sql & varr(1) & "." & Trim(varr(0)) & "=@@" & Trim(varr(0)) & "#r@@ "
                End If
            ElseIf vitem.EndsWith("#between") Then
                varr = Strings.Split(vitem, "#")
                If varr(2) = "str" Then
                    ' "price#t#str#between" becomes "t.price between '@@price#r@@' and
                    ' '@@endprice#e@@' ", with the upper bound read from an "end"-prefixed field.
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " between '@@" & Trim(varr(0)) & "#r@@' and '@@end" & Trim(varr(0)) & "#e@@' "
                Else
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " between @@" & Trim(varr(0)) & "#r@@ and @@end" & Trim(varr(0)) & "#e@@ "
                End If
            ElseIf vitem.EndsWith("#like") Then '找到#like 结尾的。        
                varr = Strings.Split(vitem, "#")
                If varr(2) = "str" Then
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " like '%@@" & Trim(varr(0)) & "#r@@%' "
                Else
                    ' On PostgreSQL a non-string column is cast to varchar before LIKE is applied.
                    sql = sql & IIf(DbSelector.DataBaseType = DbSelector.DBType.PgSql, "cast(" & varr(1) & "." & Trim(varr(0)) & " as varchar)", varr(1) & "." & Trim(varr(0))) & " like '%@@" & Trim(varr(0)) & "#r@@%' "
                End If
            ElseIf vitem.EndsWith("#more") Then '找到#more 结尾的。        
                varr = Strings.Split(vitem, "#")
                If varr(2) = "str" Then
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " >= '@@" & Trim(varr(0)) & "#r@@' "
                Else
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " >= @@" & Trim(varr(0)) & "#r@@ "
                End If
            ElseIf vitem.EndsWith("#little") Then '小于等于        
                varr = Strings.Split(vitem, "#")
                If varr(2) = "str" Then
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " <= '@@" & Trim(varr(0)) & "#r@@' "
                Else
                    sql = sql & varr(1) & "." & Trim(varr(0)) & " <= @@" & Trim(varr(0)) & "#r@@ "
                End If
            ElseIf vitem.EndsWith("#s") Then
                ' Session tokens are wrapped in "@@" again, since Split removed the delimiters, so
                ' a later substitution can still find them.
                sql = sql & "@@" & vitem & "@@"
            Else
                ' Plain SQL text is appended untrimmed so the spacing between clauses is kept.
                sql = sql & sitem
            End If
        Next
        Return sql
    End Function

#End Region

    ' end of region Method

End Class
