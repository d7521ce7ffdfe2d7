Imports System.Data
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.DataAccess.iXmlProvider
Imports Belneren.Web.DataAccess.XmlProvider
Imports Belneren.Web.DataAccess.MssqlProvider
Imports System.configuration
Imports Belneren.Web.Business

Partial Public Class Hdb

    ''' <summary>
    ''' Builds the grid's columns from the field rows of this group, composes one SQL statement from
    ''' the stored query and the request values, and binds the result to Grid. It returns an empty
    ''' string when rows were found and a localized "no data" message when the view is empty. It
    ''' throws when the group has no field rows at all.
    ''' </summary>
    Public Function GenerateQueryGrid() As String
        Dim db As BaseDataProvider
        Dim StrFilterXml As String
        Dim UserFilter As String
        Dim pageType As String
        Dim StrFilterDg As String
        Dim myRows() As DataRow
        ' These three tables are keyed by field id and are filled in the column loop below. The
        ' "#single" filter branch reads them later, so the column loop must run before the filter
        ' is built.
        Dim HtEdtitList As New Hashtable
        Dim titlel As String
        Dim Fid As String
        Dim Fieldtype As String
        Dim ishplink As String
        Dim extbname As String
        Dim DataTextl As String
        Dim isdisplay As String
        Dim htDDLConditions As New Hashtable
        Dim htDataValueField As New Hashtable

        'get columns
        myRows = Belneren.Web.DataAccess.iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "'", "porder asc")
        ' pRow first holds the group's settings row, then is reused as the loop variable over
        ' myRows.
        Dim pRow As DataRow = Belneren.Web.DataAccess.iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)
        pageType = Belneren.Web.DataAccess.ModularService.GetPageType(Pgid)
        Dim tableName = ModularService.GetTableName(Gid)
        If Not pRow Is Nothing Then
            StrFilterXml = pRow.Item("qryfilter")
            ' An empty stored query falls back to a statement generated from the group id.
            If StrFilterXml = "" Then
                StrFilterXml = GenerateQueryGridSQL(Gid)
            End If
            Dim NumOnPage As Integer
            ' A page size of zero or less falls back to 15. For example, numonpage 0 gives 15 and
            ' numonpage 20 gives 20.
            If pRow.Item("numonpage") <= 0 Then
                NumOnPage = 15
            Else
                NumOnPage = pRow.Item("numonpage")
            End If
            Grid.PageSize = NumOnPage
        End If

        ' An exception is raised only when there are no field rows. Rows that exist but are all
        ' hidden still pass and leave the grid with no bound columns.
        If myRows.Length <> 0 Then
            For Each pRow In myRows
                Fid = pRow("fid")
                ishplink = pRow("ishplink")
                titlel = iMessage.GetTitle(pRow("titlekey1"), pRow("fname"))
                Fieldtype = pRow("fieldtype")
                extbname = Trim(pRow("extbname"))
                DataTextl = pRow("DataTextl")
                isdisplay = pRow("isdisplay")
                ' These lookups are stored for every field row, displayed or not, so hidden fields
                ' can still drive "#single" filters.
                HtEdtitList.Item(Fid) = pRow("codeft")
                htDDLConditions.Item(Fid) = pRow("DDLconditions")
                htDataValueField.Item(Fid) = pRow("datavalued")

                If isdisplay = "1" Then
                    Dim Col As New BoundColumn
                    Col.HeaderText = titlel

                    ' A lookup column binds to "<alias>_<text field>". The alias is the second
                    ' space-separated word of extbname when there is one. For example, extbname
                    ' "customer c" with DataTextl "name" gives "c_name", and extbname "customer"
                    ' gives "customer_name".
                    If extbname <> "" And DataTextl <> "" Then
                        If (extbname.IndexOf(" ") > -1) Then
                            Col.DataField = Split(extbname, " ", -1, CompareMethod.Binary)(1) & "_" & DataTextl
                        Else
                            Col.DataField = extbname & "_" & DataTextl
                        End If
                    Else
                        Col.DataField = Fid
                    End If
                    ' "int" and "intmoney" use a group-separated pattern with no decimals, so
                    ' 12345 shows as "12,345" and 0 shows as an empty cell. The other numeric
                    ' types use the culture's "N" format, which gives two decimals.
                    If Fieldtype = "numeric" Or Fieldtype = "money" Or Fieldtype = "int" Or Fieldtype = "idy" Or Fieldtype = "intmoney" Then
                        If Fieldtype = "int" Or Fieldtype = "intmoney" Then
                            Col.DataFormatString = "{0:#,###}"
                        Else
                            Col.DataFormatString = "{0:N}"
                        End If
                        Col.ItemStyle.HorizontalAlign = HorizontalAlign.Right

                    ElseIf Fieldtype = "date" Then
                        Col.DataFormatString = "{0:yyyy/MM/dd}"
                    End If
                    Grid.Columns.Add(Col)
                End If
            Next
        Else
            Throw New Exception(iMessage.GetString("NoVisibleColumn"))
        End If

        'generate filter
        StrFilterXml = LCase(StrFilterXml)
        ' For "bg" forms the filter is an AND of equality tests, one for each column of the table
        ' that has a request key with the same name, ignoring case.
        If FormType = "bg" Then
            db = Belneren.Web.DataAccess.DbSelector.GetDbClass
            Dim dt As DataTable = db.GetDataTableSchemaOnly(tableName)
            For Each col As DataColumn In dt.Columns
                Dim ExistKey As Boolean = False
                For Each key As String In RequestValue.AllKeys
                    If key.ToLower = col.ColumnName.ToLower Then
                        ExistKey = True
                        Exit For
                    End If
                Next
                ' A value already wrapped in single quotes goes through QuotedSqlText. Any other
                ' present value goes through SqlNumberOrText.
                If ExistKey And Left(RequestValue(col.ColumnName), 1) = "'" And Right(RequestValue(col.ColumnName), 1) = "'" Then
                    StrFilterDg += tableName & "." & col.ColumnName & "=" & QuotedSqlText(RequestValue(col.ColumnName)) & " and "
                ElseIf ExistKey Then
                    StrFilterDg += tableName & "." & col.ColumnName & "=" & SqlNumberOrText(RequestValue(col.ColumnName)) & " and "
                End If
            Next
            dt.Dispose()
            db.Dispose()

            ' With no matching keys the filter becomes "1=0", so no rows come back. Otherwise the
            ' last four characters are cut, so "t.a=1 and " becomes "t.a=1 " with its trailing
            ' space kept.
            If StrFilterDg = "" Then
                StrFilterDg = "1=0"
            Else
                StrFilterDg = Left(StrFilterDg, Len(StrFilterDg) - 4)
            End If
            ' The key filter is placed before any "order by" and joined with "and" or "where"
            ' depending on whether " where " already appears. For example, "select * from t order
            ' by x" becomes "select * from t  where t.a=1  order by x".
            If InStr(StrFilterXml, "order by") <> 0 Then
                If InStr(StrFilterXml, " where ") <> 0 Then
                    UserFilter = Mid(StrFilterXml, 1, InStr(StrFilterXml, "order by") - 1) & " and " & StrFilterDg & " " & Mid(StrFilterXml, InStr(StrFilterXml, "order by"), Len(StrFilterXml))
                Else
                    UserFilter = Mid(StrFilterXml, 1, InStr(StrFilterXml, "order by") - 1) & " where " & StrFilterDg & " " & Mid(StrFilterXml, InStr(StrFilterXml, "order by"), Len(StrFilterXml))
                End If
            Else
                If InStr(StrFilterXml, " where ") <> 0 Then
                    UserFilter = StrFilterXml & " and " & StrFilterDg
                Else
                    UserFilter = StrFilterXml & " where " & StrFilterDg
                End If
            End If
        Else
            ' Outside "bg" forms the stored query is split on "@@". Each piece is either a
            ' condition spec, recognized by its suffix, or literal SQL appended unchanged. Pieces
            ' are joined with no separator, so the literal pieces must carry their own "where",
            ' "and" and spacing.
            For Each condStr As String In Split(StrFilterXml, "@@")
                ' The suffix test trims the piece, but the "#" split does not. Only Code is
                ' trimmed, so the table and type parts are used exactly as written.
                If Trim(condStr).EndsWith("#single") Then
                    'code#table#type#single
                    Dim items() As String = Split(condStr, "#")
                    Dim Code As String = Trim(items(0))
                    ' For fields whose code type is "03", an empty request value matches any value
                    ' returned by the field's dropdown query, or an empty string. The dropdown
                    ' query's "order by" is cut off because the query is wrapped as a derived
                    ' table named "ddl_<code>".
                    If HtEdtitList.Item(Code) = "03" Then
                        ' In Visual Basic a missing (Nothing) request value compares equal to "",
                        ' so an absent key takes this branch too.
                        If RequestValue.Item(Code) = "" Then
                            Dim TempStr As String = htDDLConditions.Item(Code)
                            TempStr = TempStr.ToLower
                            If TempStr.IndexOf(" order by ") > -1 Then
                                TempStr = Split(TempStr, " order by ", -1, CompareMethod.Binary)(0)
                            End If
                            Dim tempStr1 As String = " select " + htDataValueField.Item(Code) + " from (" + GetRealSQL(TempStr, False, Nothing, RequestValue) + ") ddl_" + Code

                            UserFilter = UserFilter & "(" & items(1) & "." & Code & " in ( " & tempStr1 & " )"
                            UserFilter = UserFilter & " or " & items(1) & "." & Code & "='')"
                        Else
                            UserFilter = UserFilter & items(1) & "." & Code & "='" & _
                                         Replace(RequestValue.Item(Code), "'", "''") & "'"
                        End If
                    Else
                        ' An empty value appends " 1=1 " so the "and" pieces written around this
                        ' condition still form valid SQL.
                        If RequestValue.Item(Code) = "" Then
                            UserFilter = UserFilter & " 1=1 "
                        Else
                            Dim filterType As String = "="
                            'filter sign
                            If items(2) = "str" Then
                                UserFilter = UserFilter & items(1) & "." & Code & filterType & "'" & _
                                          Replace(RequestValue.Item(Code), "'", "''") & "'"
                            Else
                                Dim sFilterCondition As String
                                If RequestValue.Item(Code) = "" Then
                                    sFilterCondition = "0"
                                Else
                                    sFilterCondition = "'" & Replace(RequestValue.Item(Code), "'", "''") & "'"
                                End If
                                UserFilter = UserFilter & items(1) & "." & Code & filterType & sFilterCondition
                            End If
                        End If
                    End If
                ElseIf Trim(condStr).EndsWith("#between") Then
                    'code#table#type#between
                    Dim items() As String = Split(condStr, "#")
                    Dim Code As String = Trim(items(0))
                    ' Range filters read the start value from Code and the end value from "end"
                    ' plus Code. Only an end value gives "<=", only a start value gives ">=", both
                    ' give "between", and neither gives "'1'='1'". For example, values A and M
                    ' give "t.c between  'A' and 'M'".
                    If items(2) = "str" Then
                        If Trim(RequestValue.Item(Code)) = "" And Trim(RequestValue.Item("end" & Code)) <> "" Then
                            UserFilter = UserFilter & items(1) & "." & Code & "<='" & _
                                      Replace(RequestValue.Item("end" & Code), "'", "''") & "'"
                        ElseIf Trim(RequestValue.Item(Code)) <> "" And Trim(RequestValue.Item("end" & Code)) = "" Then
                            UserFilter = UserFilter & items(1) & "." & Code & ">='" & _
                                      Replace(RequestValue.Item(Code), "'", "''") & "'"
                        ElseIf Trim(RequestValue.Item(Code)) <> "" And Trim(RequestValue.Item("end" & Code)) <> "" Then
                            UserFilter = UserFilter & items(1) & "." & Code & " between  '" & _
                                            Trim(Replace(RequestValue.Item(Code), "'", "''")) & "' and '" & Trim(Replace(RequestValue.Item("end" & Code), "'", "''")) & "'"
                        Else
                            UserFilter = UserFilter & " '1'='1' "
                        End If
                    Else
                        ' The non-string branch builds the same comparisons as the string branch,
                        ' with a trailing space added.
                        Dim sFilterCondition As String
                        If RequestValue.Item(Code) = "" Then
                            sFilterCondition = "0"
                        Else
                            sFilterCondition = RequestValue.Item(Code)
                        End If
                        If Trim(RequestValue.Item(Code)) = "" And Trim(RequestValue.Item("end" & Code)) <> "" Then
                            UserFilter = UserFilter & items(1) & "." & Code & "<='" & _
                                      Replace(RequestValue.Item("end" & Code), "'", "''") & "' "
                        ElseIf Trim(RequestValue.Item(Code)) <> "" And Trim(RequestValue.Item("end" & Code)) = "" Then
                            UserFilter = UserFilter & items(1) & "." & Code & ">='" & _
                                      Replace(RequestValue.Item(Code), "'", "''") & "' "
                        ElseIf Trim(RequestValue.Item(Code)) <> "" And Trim(RequestValue.Item("end" & Code)) <> "" Then
                            UserFilter = UserFilter & items(1) & "." & Code & " between  '" & _
                                            Trim(Replace(RequestValue.Item(Code), "'", "''")) & "' and '" & Trim(Replace(RequestValue.Item("end" & Code), "'", "''")) & "' "
                        Else
                            UserFilter = UserFilter & " '1'='1' "
                        End If
                    End If
                ElseIf Trim(condStr).EndsWith("#like") Then
                    'code#table#type#like
                    Dim items() As String = Split(condStr, "#")
                    Dim Code As String = Trim(items(0))
                    ' The value is wrapped in "%" on both sides, so an empty value gives "like
                    ' '%%'".
                    If items(2) = "str" Then
                        UserFilter = UserFilter & items(1) & "." & Code & " like '%" & _
                                   Replace(RequestValue.Item(Code), "'", "''") & "%'"
                    Else
                        ' On PostgreSQL a non-string column is cast to varchar before "like" is
                        ' applied. Other databases use the column as it is.
                        UserFilter = UserFilter & IIf(DbSelector.DataBaseType = DbSelector.DBType.PgSql, "cast(" & items(1) & "." & Code & " as varchar)", items(1) & "." & Code) & " like '%" & _
                                    Replace(RequestValue.Item(Code), "'", "''") & "%'"
                    End If
                ElseIf Trim(condStr).EndsWith("#more") Then
                    'code#table#type#more
                    Dim items() As String = Split(condStr, "#")
                    Dim Code As String = Trim(items(0))
                    ' Unlike "#single" and "#between", an empty value here appends nothing at all.
                    ' Any literal connector around this piece must therefore tolerate the
                    ' condition being absent.
                    If RequestValue.Item(Code) <> "" Then
                        If items(2) = "str" Then
                            UserFilter = UserFilter & items(1) & "." & Code & " >= '" & _
                                       Replace(RequestValue.Item(Code), "'", "''") & "'"
                        Else
                            UserFilter = UserFilter & items(1) & "." & Code & " >= '" & _
                                    Replace(RequestValue.Item(Code), "'", "''") & "'"
                        End If
                    End If
                ElseIf Trim(condStr).EndsWith("#little") Then
                    'code#table#type#little
                    Dim items() As String = Split(condStr, "#")
                    Dim Code As String = Trim(items(0))
                    If RequestValue.Item(Code) <> "" Then
                        If items(2) = "str" Then
                            UserFilter = UserFilter & items(1) & "." & Code & " <= '" & _
                                       Replace(RequestValue.Item(Code), "'", "''") & "'"
                        Else
                            UserFilter = UserFilter & items(1) & "." & Code & " <= '" & _
                                    Replace(RequestValue.Item(Code), "'", "''") & "'"
                        End If
                    End If
                ElseIf Trim(condStr).EndsWith("#r") Then
                    'expression#r
                    Dim Code As String = Split(condStr, "#r")(0)
                    UserFilter = UserFilter & Replace(RequestValue.Item(Code), "'", "''")
                ElseIf Trim(condStr).EndsWith("#e") Then
                    'expression#e
                    Dim Code As String = Split(condStr, "#e")(0)
                    ' A missing or empty value appends the fixed placeholder text instead of an
                    ' expression.
                    If RequestValue.Item(Code) = "" Or RequestValue.Item(Code) Is Nothing Then
                        UserFilter = UserFilter & "zzzzzzzzzzzzzzzzzzzzzzz"
                    Else
                        UserFilter = UserFilter & Replace(RequestValue.Item(Code), "'", "''")
                    End If
                ElseIf Trim(condStr).EndsWith("#s") Then
                    'expression#s
                    Dim Code As String = Split(condStr, "#s")(0)
                    ' The text before "#s" is looked up in UserProfile.Items rather than in the
                    ' request values.
                    UserFilter = UserFilter & UserProfile.Items(Code)
                Else
                    'string
                    UserFilter = UserFilter & condStr
                End If
            Next
        End If

        ' A fresh provider runs the composed statement and is disposed once the view has been
        ' returned.
        db = Belneren.Web.DataAccess.DbSelector.GetDbClass
        Dim dv As DataView = db.GetDataView(UserFilter)
        db.Dispose()
        ' An empty result still binds, with a Nothing source, so the grid is cleared. The
        ' localized message is then returned for the caller to show.
        If dv.Count > 0 Then
            Grid.DataSource = dv
            Grid.DataBind()
            Return ""
        Else
            Grid.DataSource = Nothing
            Grid.DataBind()
            Return iMessage.GetString("No_Data_Found")
        End If
    End Function

End Class
