Imports System.io
Imports System.Text
Imports System.Web
Imports System.Web.HttpUtility
Imports Belneren.Web.UI
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Upload
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class Hdb
    Implements IDisposable

#Region "GenerateGrid"

    ''' <summary>
    ''' 生成报表GRID
    ''' </summary>
    Public Function GenerateGrid() As String

        ' Field rows for this grid; the loop below adds one grid column per displayed row, so the
        ' grid's column order follows porder.
        Dim dsColumn As DataRow()
        Dim dvMain As DataView
        ' These three tables are keyed by fid and are filled for every field row, hidden ones
        ' included. The "#single" token handling reads them by the token's field name, so that
        ' name must match fid exactly, since Hashtable string keys are case-sensitive.
        Dim field_DDLcondition As New Hashtable '记录下拉列的条件
        Dim FDdq As New Hashtable '从代码mdcode中查询要显示的值
        Dim field_hpstr As New Hashtable

        ' Gid is placed inside the quotes of the filter text, and "porder asc" fixes the order in
        ' which columns are added.
        dsColumn = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "'", "porder asc")

        ' The grid's model row from apmodelg. When it is Nothing, strsql stays empty and the page
        ' size set here is left unchanged.
        Dim drTable As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)

        Dim pageTypeName As String
        pageTypeName = ModularService.GetPageType(Pgid)

        '页面的母版本
        Dim enumpType As PageType
        ' The page type chooses the target page and frame of hyperlink columns in the Select Case
        ' blocks below.
        enumpType = ModularService.ReturnPageType(Pgid, "")

        Dim strsql As String = ""

        Dim tableName As String
        Dim titleText As String
        Dim fileid As String
        Dim ishplink As String
        Dim FdType As String
        Dim extbName As String
        Dim precision As String
        Dim separatorString As String
        Dim DataText As String
        Dim isdisplay As String
        Dim hplinkcolumn As Belneren.Web.UI.WebControls.iHyperLinkColumn
        Dim boundcolumn As Belneren.Web.UI.WebControls.iBoundColumn
        Dim workurl As String
        Dim target As String
        Dim titleCssClass, titleStyles, dataCssClass, dataStyles As String

        ' tableName is used for the extra where string and, in the "bg" branch, for reading the
        ' schema and for qualifying each column name.
        tableName = ModularService.GetTableName(Gid)

        If Not drTable Is Nothing Then
            ' qryfilter holds a stored query text; a blank one is replaced by a generated query.
            strsql = drTable("qryfilter")
            If strsql.Trim = "" Then
                strsql = GenerateGridSQL(Gid)
            Else
                Dim newwhere As String = ""
                Dim neworder As String = ""
                Dim itemno As Integer
                ' The query is split at the first " order by " so the extra where text goes before
                ' the sort clause. Example: "select * from t order by a" gives newwhere "select *
                ' from t " and neworder " order by a". The search uses IndexOf, so an " order by "
                ' inside a subquery would be taken as the split point.
                itemno = strsql.ToLower.IndexOf(" order by ")
                If itemno > -1 Then
                    newwhere = Microsoft.VisualBasic.Left(strsql, itemno + 1)
                    neworder = strsql.Substring(itemno)
                Else
                    newwhere = strsql
                    neworder = ""
                End If

                ' The result of getWhereString is spliced between the query body and its sort
                ' clause, with a space on each side.
                strsql = newwhere & " " & Business.Business.getWhereString(tableName, Pgid, "") & " " & neworder
            End If

            Dim GridPageSize As Integer
            ' A template value of zero or less falls back to 15 rows per page.
            If drTable("numonpage") <= 0 Then
                GridPageSize = 15
            Else
                GridPageSize = drTable("numonpage")
            End If

            '如果模板的设置为0，则为默认值，如果模板的设置小于默认值则直接取模板值
            If Me.GridPageSize = 0 Then
                Grid.PageSize = GridPageSize
            Else
                If GridPageSize < Me.GridPageSize Then
                    Grid.PageSize = GridPageSize
                Else
                    Grid.PageSize = Me.GridPageSize
                End If
            End If

        End If

        ' Only a grid with no field rows at all throws here. Rows that all have isdisplay other
        ' than "1" pass this check and leave the grid with no added columns.
        If dsColumn.Length() <> 0 Then
            For Each drColumn As DataRow In dsColumn
                ' Each field row supplies the column settings read below. These are read before
                ' the isdisplay test, so hidden fields still register their code type, dropdown
                ' condition and value field for the filter tokens.
                fileid = drColumn("fid")
                ishplink = drColumn("ishplink")
                titleText = iMessage.GetTitle(drColumn("titlekey1"), drColumn("fname"))
                FdType = drColumn("fieldtype")
                extbName = Trim(drColumn("extbname"))
                DataText = drColumn("DataTextl")
                isdisplay = drColumn("isdisplay")
                FDdq(fileid) = drColumn("codeft")
                field_DDLcondition(fileid) = drColumn("DDLconditions")

                precision = drColumn("precision")
                separatorString = drColumn("separator")
                field_hpstr(fileid) = drColumn("datavalued")

                titleCssClass = drColumn("titleClassName")
                titleStyles = drColumn("titleStyles")
                dataCssClass = drColumn("dataClassName")
                dataStyles = drColumn("dataStyles")

                ' Only fields flagged "1" become grid columns.
                If isdisplay = "1" Then
                    ' Type "idy" is checked before the hyperlink flag, so an identity column never
                    ' becomes a link. It is centred and gets no data field here.
                    If FdType = "idy" Then
                        Dim idyhplinkcolumn As New Belneren.Web.UI.WebControls.iDentityColumn
                        idyhplinkcolumn.HeaderText = titleText
                        idyhplinkcolumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
                        idyhplinkcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Center
                        idyhplinkcolumn.CssClass = dataCssClass
                        idyhplinkcolumn.Style = dataStyles
                        idyhplinkcolumn.TitleCssClass = titleCssClass
                        idyhplinkcolumn.TitleStyle = titleStyles
                        Grid.Columns.Add(idyhplinkcolumn)
                    Else
                        ' A link column takes its URL argument from each data row's "hpstr" field,
                        ' and its value from the fid field.
                        If ishplink = "1" Then

                            hplinkcolumn = New Belneren.Web.UI.WebControls.iHyperLinkColumn
                            hplinkcolumn.DataNavigateUrlField = "hpstr"
                            hplinkcolumn.DataValueField = fileid
                            hplinkcolumn.CssClass = dataCssClass
                            hplinkcolumn.Style = dataStyles
                            hplinkcolumn.TitleCssClass = titleCssClass
                            hplinkcolumn.TitleStyle = titleStyles


                            '超链接链接地址
                            If FormType = "g" Then
                                Select Case enumpType
                                    Case PageType.DoubleConvert_C, PageType.DoubleConvert_D
                                        workurl = "Nheadform"
                                        target = "headform"
                                    Case PageType.DoubleLeftRight_C, PageType.DoubleLeftRight_D
                                        workurl = "Nheadform"
                                        target = "formframe"
                                    Case PageType.SingleLeftRight_B, PageType.TreeView
                                        workurl = "NEditform"
                                        target = "formframe"
                                    Case PageType.TabpeFormMul
                                        workurl = "NTabPageFormMul"
                                        target = "formframe"
                                    Case PageType.TabpeFormSgl
                                        workurl = "NTabPageFormSgl"
                                        target = "formframe"
                                    Case Else
                                        workurl = "headform"
                                        target = "headform"
                                End Select
                            Else
                                Select Case enumpType
                                    Case PageType.SingleConvert_B, PageType.DoubleConvert_B
                                        workurl = "bodyform3"
                                        target = "bodyform"
                                    Case PageType.DoubleConvert_C, PageType.DoubleConvert_D
                                        workurl = "Nbodyform3"
                                        target = "bodyform"
                                    Case Else
                                        workurl = "bodyform"
                                        target = "bodyform"
                                End Select
                            End If

                            ' "bg" grids link to the gid of the page's "bf" form, and others to
                            ' its "f" form. The {0} is filled with the row's hpstr value. Example:
                            ' workurl "bodyform" and gid X give "bodyform.aspx?gid=X&{0}".
                            If FormType = "bg" Then
                                hplinkcolumn.DataNavigateUrlFormatString = workurl & ".aspx?gid=" & _
                                                                           ModularService.GetGid(Pgid, "bf") & "&{0}"
                            Else
                                hplinkcolumn.DataNavigateUrlFormatString = workurl & ".aspx?gid=" & _
                                                                           ModularService.GetGid(Pgid, "f") & "&{0}"
                            End If
                            ' In a "QU" query window the link calls the page's ReturnValue script
                            ' with the hpstr value instead of opening a form.
                            If QueryWindowType = "QU" Then
                                hplinkcolumn.DataNavigateUrlFormatString = "javascript:ReturnValue(""{0}"")"
                                target = "_self"
                            End If

                            ' The text shown comes from a joined column named alias_field. When
                            ' extbName holds "table alias", the part after the first space is
                            ' used. Example: "mdcode c" with DataText "name" gives "c_name", while
                            ' "mdcode" alone gives "mdcode_name". Without both values the raw fid
                            ' is shown.
                            If extbName <> "" And DataText <> "" Then
                                If extbName.IndexOf(" ") > -1 Then
                                    hplinkcolumn.DataTextField = Trim(Split(extbName, " ")(1)) & "_" & DataText
                                Else
                                    hplinkcolumn.DataTextField = extbName & "_" & DataText
                                End If
                            Else
                                hplinkcolumn.DataTextField = fileid
                            End If

                            hplinkcolumn.Target = target
                            ' In query windows the final target is empty, replacing the "_self"
                            ' set above.
                            If QueryWindowType = "QU" Then
                                hplinkcolumn.Target = ""
                            End If
                            hplinkcolumn.HeaderText = titleText

                            If FdType = "numeric" Or FdType = "money" Or _
                                FdType = "int" Or FdType = "idy" Or _
                                 FdType = "intmoney" Then

                                If FdType = "int" OrElse FdType = "intmoney" Then
                                    ' The "#,###" format groups thousands with no decimals.
                                    ' Example: 1234567 shows as "1,234,567", while 0 shows as an
                                    ' empty string because the # placeholders drop a zero.
                                    hplinkcolumn.DataTextFormatString = "{0:#,###}"
                                ElseIf FdType = "money" Then
                                    ' "N" uses the current culture with its default of two
                                    ' decimals. Example: 1234.5 shows as "1,234.50" in an English
                                    ' culture.
                                    hplinkcolumn.DataTextFormatString = "{0:N}"
                                Else
                                    '数字型按照精度打印
                                    hplinkcolumn.DataTextFormatString = iFunctions.GetDataGridFormatString(precision, separatorString)
                                End If

                                ' For link columns only the cells are right-aligned; the header
                                ' keeps its default alignment. Bound columns below align both.
                                hplinkcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                            Else '显示横向
                                If FdType = "date" Then
                                    ' In a .NET custom date format "/" stands for the culture's
                                    ' date separator, so the shown separator can differ from a
                                    ' slash.
                                    hplinkcolumn.DataTextFormatString = "{0:yyyy/MM/dd}"
                                    hplinkcolumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
                                    hplinkcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                                Else
                                    hplinkcolumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
                                    hplinkcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                                End If
                            End If

                            Grid.Columns.Add(hplinkcolumn)
                        Else
                            ' A bound column is used for displayed fields that are neither
                            ' identity nor link columns. It carries the same value and text field
                            ' rules as the link column.
                            boundcolumn = New Belneren.Web.UI.WebControls.iBoundColumn
                            boundcolumn.CssClass = dataCssClass
                            boundcolumn.Style = dataStyles
                            boundcolumn.TitleCssClass = titleCssClass
                            boundcolumn.TitleStyle = titleStyles

                            boundcolumn.HeaderText = titleText
                            boundcolumn.DataValueField = fileid


                            If extbName <> "" And DataText <> "" Then
                                If extbName.IndexOf(" ") > -1 Then
                                    ' Unlike the link column, the alias taken here is not trimmed.
                                    boundcolumn.DataTextField = Split(extbName, " ")(1) & "_" & DataText
                                Else
                                    boundcolumn.DataTextField = extbName & "_" & DataText
                                End If
                            Else
                                boundcolumn.DataTextField = fileid
                            End If

                            If FdType = "numeric" Or FdType = "money" Or _
                                FdType = "int" Or FdType = "idy" Or _
                                FdType = "intmoney" Then
                                If FdType = "int" OrElse FdType = "intmoney" Then
                                    boundcolumn.DataFormatString = "{0:#,###}"
                                ElseIf FdType = "money" Then
                                    boundcolumn.DataFormatString = "{0:N}"
                                Else
                                    '数字型按照精度打印
                                    boundcolumn.DataFormatString = iFunctions.GetDataGridFormatString(precision, separatorString)
                                End If

                                ' Numeric types are right-aligned in both header and cells.
                                boundcolumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
                                boundcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                            Else '显示横向
                                If FdType = "date" Then
                                    boundcolumn.DataFormatString = "{0:yyyy/MM/dd}"
                                    boundcolumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
                                    boundcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                                Else
                                    boundcolumn.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
                                    boundcolumn.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                                End If
                            End If

                            Grid.Columns.Add(boundcolumn)
                        End If

                    End If
                End If
            Next
        Else
            ' The message comes from the localized resource key "NoVisibleColumn".
            Throw New Exception(iMessage.GetString("NoVisibleColumn"))
        End If

        Dim conn As BaseDataProvider

        Dim strbg As String
        Dim qujian As String
        ' For "bg" grids, the filter is built from request values whose keys match, ignoring case,
        ' a column of the main table. Each match adds one "and"-joined equality.
        If FormType = "bg" Then
            conn = DbSelector.GetDbClass
            Dim datTable As DataTable

            ' Only the schema is loaded; the rows are not needed, just the column names.
            datTable = conn.GetDataTableSchemaOnly(tableName)

            For Each dc As DataColumn In datTable.Columns
                Dim findcolumn As Boolean = False
                For Each c As String In RequestValue.AllKeys
                    If c.ToLower = dc.ColumnName.ToLower Then
                        findcolumn = True
                        Exit For
                    End If
                Next

                '如果存在这个关键字段，并且值不空则，判断是字符串还是数字
                If findcolumn Then
                    ' A value wrapped in single quotes is compared as a literal. Example:
                    ' "'O'Neil'" becomes 'O''Neil'. Any other value is compared against the column
                    ' cast to text, so numeric and text columns both match the string form.
                    If Len(RequestValue(dc.ColumnName)) > 0 Then
                        If (Microsoft.VisualBasic.Left(RequestValue(dc.ColumnName), 1) = "'" And Microsoft.VisualBasic.Right(RequestValue(dc.ColumnName), 1) = "'") Then
                            qujian = qujian & tableName & "." & dc.ColumnName & "=" & QuotedSqlText(RequestValue(dc.ColumnName)) & " and "
                        Else
                            Select Case DbSelector.DataBaseType
                                Case DbSelector.DBType.Oracle
                                    qujian = qujian & "TO_CHAR(" & tableName & "." & dc.ColumnName & ")='" & Replace(RequestValue(dc.ColumnName), "'", "''") & "' and "
                                Case DbSelector.DBType.PgSql
                                    qujian = qujian & "CAST(" & tableName & "." & dc.ColumnName & " as varchar)='" & Replace(RequestValue(dc.ColumnName), "'", "''") & "' and "
                                Case Else
                                    qujian = qujian & "CAST(" & tableName & "." & dc.ColumnName & " as nvarchar)='" & Replace(RequestValue(dc.ColumnName), "'", "''") & "' and "
                            End Select
                        End If
                    Else
                        ' An empty request value matches empty text; on Oracle it becomes IS NULL,
                        ' since Oracle stores '' as NULL.
                        Select Case DbSelector.DataBaseType
                            Case DbSelector.DBType.Oracle
                                qujian = qujian & "TO_CHAR(" & tableName & "." & dc.ColumnName & ") IS NULL and "
                            Case DbSelector.DBType.PgSql
                                qujian = qujian & "cast(" & tableName & "." & dc.ColumnName & " as varchar)='' and "
                            Case Else
                                qujian = qujian & "cast(" & tableName & "." & dc.ColumnName & " as nvarchar)='' and "
                        End Select
                    End If
                End If
            Next
            datTable.Dispose()
            conn.Dispose()
            ' Removing four characters drops the final "and " and leaves a trailing space.
            ' Example: "t.a='1' and " becomes "t.a='1' ". If no request key matched, qujian is
            ' still Nothing, its length is 0, and "1=0" makes the query return no rows.
            If Len(qujian) >= 4 Then
                qujian = Microsoft.VisualBasic.Left(qujian, Len(qujian) - 4)
            Else
                qujian = "1=0"
            End If

            '改写销售SQL
            Dim fromcolumn As String = Mid(strsql, LCase(strsql).LastIndexOf("from") + 1, Len(strsql))

            fromcolumn = LCase(fromcolumn)
            ' The filter goes before the last "order by", joined with "where" or "and". Example:
            ' "select a from t order by a" with "t.x='1' " gives "select a from t  where t.x='1'
            ' order by a".
            If InStr(fromcolumn, "order by", CompareMethod.Binary) <> 0 Then
                If InStr(fromcolumn, " where ", CompareMethod.Binary) = 0 Then
                    strbg = Mid(strsql, 1, LCase(strsql).LastIndexOf("order by")) & " where " & _
                    qujian & " " & Mid(strsql, LCase(strsql).LastIndexOf("order by") + 1, Len(strsql))
                Else
                    strbg = Mid(strsql, 1, LCase(strsql).LastIndexOf("order by")) & " and " & _
                    qujian & " " & Mid(strsql, LCase(strsql).LastIndexOf("order by") + 1, Len(strsql))
                End If
            Else
                If InStr(fromcolumn, " where ", CompareMethod.Binary) = 0 Then
                    strbg = strsql & " where " & qujian
                Else
                    strbg = strsql & " and " & qujian
                End If
            End If

            ' The built text gets a final pass against the request values before it runs.
            strbg = iFunctions.GetRealSql(strbg, RequestValue)
        Else

            Dim strdz As String
            ' Other grids treat the query as pieces split on "@@". A piece ending in a "#kind"
            ' marker has the form name#alias#type#kind and becomes a condition; any other piece is
            ' copied unchanged. Example: "select * from t where @@code#t#str#single@@ order by 1"
            ' with code=A yields "select * from t where t.code='A' order by 1". strbg starts as
            ' Nothing, which concatenates as empty.
            For Each s As String In Split(strsql, "@@")
                If Trim(s).EndsWith("#single") Then
                    Dim f As String() = Split(s, "#")
                    Dim name As String = Trim(f(0))

                    ' A field with code type "03" and no request value is limited to the values
                    ' its dropdown query returns, or to empty text. The dropdown query is wrapped
                    ' as a derived table named "ddl_" plus the field, and selects that field's
                    ' datavalued column.
                    If FDdq(name) = "03" Then
                        If RequestValue(name) = "" Then
                            strdz = field_DDLcondition(name)
                            strdz = Replace(strdz, vbCrLf, "")
                            If Microsoft.VisualBasic.LCase(strdz).IndexOf(" order by ") > -1 Then
                                ' The sort clause is cut off so the dropdown query can sit inside
                                ' "from ( ... )". The kept text ends with the space before
                                ' "order".
                                strdz = Microsoft.VisualBasic.Left(strdz, Microsoft.VisualBasic.LCase(strdz).IndexOf(" order by ") + 1)
                            End If


                            Dim text As String
                            text = " select " + field_hpstr(name) + " from (" + GetRealSQL(strdz, False, Nothing, RequestValue) + ") ddl_" + name

                            strbg = strbg & "(" & f(1) & "." & name & " in ( " & text & " )"
                            strbg = strbg & " or " & f(1) & "." & name & "='')"
                        Else
                            ' A chosen "03" value is compared as a quoted string, with single
                            ' quotes doubled.
                            strbg = strbg & f(1) & "." & name & "='" & Replace(RequestValue(name), "'", "''") & "'"
                        End If
                    Else
                        If RequestValue(name) = "" Then
                            ' An empty filter value becomes " 1=1 ", so the surrounding "and"
                            ' chain written in the query text stays valid.
                            strbg = strbg & (" 1=1 ")
                        Else
                            Dim paramtype As String = "="
                            ' Type "str" always quotes the value. Other types pass through
                            ' SqlNumberOrText, so numeric-looking text goes in unquoted.
                            If (f(2) = "str") Then
                                strbg = strbg & f(1) & "." & name & paramtype & "'" & Replace(RequestValue(name), "'", "''") & "'"
                            Else
                                Dim value As String
                                If (RequestValue(name) = "") Then
                                    value = "0"
                                Else
                                    value = RequestValue(name)
                                End If
                                strbg = strbg & f(1) & "." & name & paramtype & SqlNumberOrText(value)
                            End If
                        End If
                    End If
                ElseIf Trim(s).EndsWith("#between") Then
                    ' A range reads its start from the field name and its end from "end" plus the
                    ' name. Example: amt empty and endamt=100 on a non-str field give "t.amt<=100
                    ' ". A missing start or end produces a one-sided bound, and both missing
                    ' produce " 1=1 ". For text, values are trimmed only when both ends are given.
                    Dim f As String() = Split(s, "#")
                    Dim name As String = Trim(f(0))
                    If (f(2) = "str") Then
                        If Trim(RequestValue(name)) = "" And Trim(RequestValue("end" & name)) <> "" Then
                            strbg = strbg & f(1) & "." & name & "<='" & Replace(RequestValue("end" & name), "'", "''") & "'"
                        ElseIf Trim(RequestValue(name)) <> "" And Trim(RequestValue("end" & name)) = "" Then
                            strbg = strbg & f(1) & "." & name & ">='" & Replace(RequestValue(name), "'", "''") & "'"
                        ElseIf Trim(RequestValue(name)) <> "" And Trim(RequestValue("end" & name)) <> "" Then
                            strbg = strbg & f(1) & "." & name & " between  '" & Replace(Trim(RequestValue(name)), "'", "''") & "' and '" & Replace(Trim(RequestValue("end" & name)), "'", "''") & "'"
                        Else
                            strbg = strbg & " 1=1 "
                        End If
                    Else
                        Dim sval As String
                        If (RequestValue(name) = "") Then
                            sval = "0"
                        Else
                            sval = RequestValue(name)
                        End If
                        If Trim(RequestValue(name)) = "" And Trim(RequestValue("end" & name)) <> "" Then
                            strbg = strbg & f(1) & "." & name & "<=" & SqlNumberOrText(RequestValue("end" & name)) & " "
                        ElseIf Trim(RequestValue(name)) <> "" And Trim(RequestValue("end" & name)) = "" Then
                            strbg = strbg & f(1) & "." & name & ">=" & SqlNumberOrText(RequestValue(name)) & " "
                        ElseIf Trim(RequestValue(name)) <> "" And Trim(RequestValue("end" & name)) <> "" Then
                            strbg = strbg & f(1) & "." & name & " between  " & SqlNumberOrText(Trim(RequestValue(name))) & " and " & SqlNumberOrText(Trim(RequestValue("end" & name))) & " "
                        Else
                            strbg = strbg & " 1=1 "
                        End If
                    End If
                ElseIf Trim(s).EndsWith("#like") Then
                    Dim f As String() = Split(s, "#")
                    Dim name As String = Trim(f(0))
                    ' A like filter matches the value anywhere in the column. On PostgreSQL,
                    ' non-str columns are cast to varchar first, because like needs text there.
                    If (RequestValue(name) <> "") Then
                        If (f(2) = "str") Then
                            strbg = strbg & f(1) & "." & name & " like '%" & Replace(RequestValue(name), "'", "''") & "%'"
                        Else
                            strbg = strbg & IIf(DbSelector.DataBaseType = DbSelector.DBType.PgSql, "cast(" & f(1) & "." & name & " as varchar)", f(1) & "." & name) & " like '%" & Replace(RequestValue(name), "'", "''") & "%'"
                        End If
                    Else
                        strbg = strbg & ("1=1")
                    End If
                ElseIf Trim(s).EndsWith("#more") Then
                    Dim f As String() = Split(s, "#")
                    Dim name As String = Trim(f(0))
                    ' "#more" gives an inclusive lower bound and "#little" an inclusive upper
                    ' bound. Both fall back to "1=1" when empty.
                    If (RequestValue(name) <> "") Then
                        If (f(2) = "str") Then
                            strbg = strbg & f(1) & "." & name & " >= '" & Replace(RequestValue(name), "'", "''") & "'"
                        Else
                            strbg = strbg & f(1) & "." & name & " >= " & SqlNumberOrText(RequestValue(name)) & ""
                        End If
                    Else
                        strbg = strbg & ("1=1")
                    End If
                ElseIf Trim(s).EndsWith("#little") Then
                    Dim f As String() = Split(s, "#")
                    Dim name As String = Trim(f(0))
                    If (RequestValue(name) <> "") Then
                        If (f(2) = "str") Then
                            strbg = strbg & f(1) & "." & name & " <= '" & Replace(RequestValue(name), "'", "''") & "'"
                        Else
                            strbg = strbg & f(1) & "." & name & " <= " & SqlNumberOrText(RequestValue(name)) & ""
                        End If
                    Else
                        strbg = strbg & ("1=1")
                    End If
                ElseIf Trim(s).EndsWith("#r") Then
                    ' "#r" inserts the raw request value with quotes doubled but adds no quotes
                    ' itself, so the query text must supply any quotes. The name is not trimmed,
                    ' so the token must carry no surrounding spaces.
                    Dim name As String = Split(s, "#r")(0)
                    strbg = strbg & (Replace(RequestValue(name), "'", "''"))
                ElseIf Trim(s).EndsWith("#e") Then
                    Dim name As String = Split(s, "#e")(0)
                    ' In VB a Nothing string equals "", so the first test already covers a missing
                    ' value. A missing or empty value is replaced by a fixed filler text instead
                    ' of being left blank.
                    If (RequestValue(name) = "" Or RequestValue(name) Is Nothing) Then
                        strbg = strbg & ("zzzzzzzzzzzzzzzzzzzzzzz")
                    Else
                        strbg = strbg & (Replace(RequestValue(name), "'", "''"))
                    End If
                ElseIf Trim(s).EndsWith("#s") Then
                    ' "#s" inserts the user profile item of that name as it is, with no quoting or
                    ' quote doubling.
                    Dim name As String = Split(s, "#s")(0)
                    '循环读取Session相应变量值
                    strbg = strbg & (UserProfile.Items(name))
                Else
                    strbg = strbg & s
                End If
            Next

        End If

        '创建连接
        conn = DbSelector.GetDbClass
        ' Disconnect runs on both paths. A failure rethrows with the full SQL text ahead of the
        ' original message, and the original exception object is not kept.
        Try
            dvMain = conn.GetDataView(strbg)
            conn.Disconnect()
        Catch ex As Exception
            conn.Disconnect()
            Throw New Exception(strbg & vbNewLine & ex.Message)
        End Try
        ' An empty string tells the caller that rows were bound. With no rows, binding Nothing
        ' clears the grid and the localized "No_Data_Found" text is returned.
        If dvMain.Count > 0 Then
            Grid.DataSource = dvMain
            Grid.DataBind()
            Return ""
        Else
            Grid.DataSource = Nothing
            Grid.DataBind()
            Return iMessage.GetString("No_Data_Found")
        End If

    End Function

    ''' <summary>
    ''' A value that parses as a number under invariant culture and Float style is returned
    ''' unchanged, to be used unquoted. Float style allows a sign, a decimal point, an exponent and
    ''' surrounding spaces, but no thousands separator. Example: "1.5e3" stays as is, while "1,000"
    ''' becomes '1,000' with quotes.
    ''' </summary>
    Private Shared Function SqlNumberOrText(ByVal value As String) As String
        Dim d As Double
        If Double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) Then
            Return value
        End If
        Return "'" & Replace(value, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' The first and last characters are removed without checking them, so callers pass only values
    ''' already known to start and end with a quote. The inner quotes are doubled. Example:
    ''' "'O'Neil'" gives 'O''Neil', and a single "'" gives ''.
    ''' </summary>
    Private Shared Function QuotedSqlText(ByVal value As String) As String
        Dim inner As String = ""
        If Len(value) >= 2 Then
            inner = Mid(value, 2, Len(value) - 2)
        End If
        Return "'" & Replace(inner, "'", "''") & "'"
    End Function

#End Region

End Class
