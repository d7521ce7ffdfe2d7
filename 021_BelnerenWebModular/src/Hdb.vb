' Holds the context of one modular web form, such as its form id, page id, grid controls and host
' page, and builds the SQL text that feeds the form's grid from field definitions stored per page.
' The caller sets Gid, and the other ids come from it on first read: Pgid and FormType are looked
' up from Gid, and Pid from Pgid. Each is cached once it is non-empty. GenerateQueryGridSQL walks
' the field rows, adding select columns, linked-table joins, filter markers and sort keys as it
' goes. It then builds the WHERE clause and returns one SELECT string, with different rules for
' SQL Server and PostgreSQL.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports System.Web.UI.WebControls
Imports Belneren.Web.Modular.CustomizableSQL
Imports System.Web

Partial Public Class Hdb
    Implements IDisposable

    Private _FormType As String
    Public Property FormType() As String
        Get
            ' Both Nothing and "" compare equal to "" in VB, so an unset value triggers the
            ' lookup. A lookup that returns "" is repeated on every read, and once a non-empty
            ' value is cached it is not refreshed when Gid changes.
            If _FormType = "" Then _FormType = ModularService.GetFormType(Gid)
            Return _FormType
        End Get
        Set(ByVal value As String)
            _FormType = value
        End Set
    End Property

    Private PgMode As PageMode
    Private NewLoad As Boolean
    Private BtnID As ButtionID
    Private FieldsAndValue As Specialized.NameValueCollection

    Private _FormTable As System.Web.UI.WebControls.Table
    Public Property FormTable() As System.Web.UI.WebControls.Table
        Get
            Return _FormTable
        End Get
        Set(ByVal value As System.Web.UI.WebControls.Table)
            _FormTable = value
        End Set
    End Property

    Public ParentGid As String
#Region "主鍵"
    Private _Pid As String

    Public Property Pid() As String
        Get
            ' Pid is derived from Pgid, so reading it can trigger two lookups on a fresh instance:
            ' first Pgid from Gid, then Pid from Pgid.
            If _Pid = "" Then _Pid = ModularService.GetPid(Pgid)
            Return _Pid
        End Get
        Set(ByVal value As String)
            _Pid = value
        End Set
    End Property
#End Region

#Region "頁面編號"
    Private _Pgid As String
    Public Property Pgid() As String
        Get
            ' Pgid is derived from Gid, so Gid must be set before the first read, or the lookup
            ' runs with an empty form id.
            If _Pgid = "" Then _Pgid = ModularService.GetPgid(Gid)
            Return _Pgid
        End Get
        Set(ByVal value As String)
            _Pgid = value
        End Set
    End Property
#End Region

#Region "頁面類別代碼"
    Public ReadOnly Property CodePT() As String
        Get
            ' Unlike the other ids this value is not cached, so every read calls the service
            ' again.
            Return ModularService.GetPageType(Pgid)

        End Get

    End Property
#End Region

#Region "表單編號"
    Private _Gid As String
    Public Property Gid() As String
        Get
            Return _Gid
        End Get
        Set(ByVal value As String)
            _Gid = value
        End Set
    End Property
#End Region

#Region "Grid專用資料面板"
    Private _DataPanel As Panel
    Public Property DataPanel() As Panel
        Get
            Return _DataPanel
        End Get
        Set(ByVal value As Panel)
            _DataPanel = value
        End Set
    End Property
#End Region

#Region "主要DataGrid"
    Private _Grid As iDataGrid
    Public Property Grid() As iDataGrid
        Get
            Return _Grid
        End Get
        Set(ByVal value As iDataGrid)
            _Grid = value
        End Set
    End Property
    Private _GridView As GridView
    Public Property GridView() As GridView
        Get
            Return _GridView
        End Get
        Set(ByVal value As GridView)
            _GridView = value
        End Set
    End Property
#End Region

#Region "發生變動的組件欄位"
    ''' <summary>
    ''' Created with the instance and exposed read-only, so callers fill this collection in place
    ''' and cannot replace it.
    ''' </summary>
    Private _ValueChanged As New Specialized.NameValueCollection
    Public ReadOnly Property ValueChanged() As Specialized.NameValueCollection
        Get
            Return _ValueChanged
        End Get
    End Property
#End Region

#Region "頁面變數"
    Private _Page As System.Web.UI.Page
    Public Property Page() As System.Web.UI.Page
        Get
            Return _Page
        End Get
        Set(ByVal value As System.Web.UI.Page)
            _Page = value
        End Set
    End Property
#End Region

#Region "GridView設定"

    ''' <summary>
    ''' Left at 0 unless a caller sets it.
    ''' </summary>
    Public GridPageSize As Integer = 0
#End Region

#Region "主form存放js地方"
    Public jsDictory As String
#End Region


#Region "動態QuerySQL生成"
    Public Function GenerateQueryGridSQL(ByVal _Gid As String) As String

        Dim sSelectTb, strFieldDisplay, strFieldOrder, sJoinTbTmp, RowAttPrp, sqlWhere As String
        Dim sSelect As String = ""
        Dim sJoinTb As String
        Dim rows() As DataRow
        Dim drFieldTmp As DataRow
        Dim ftName, strCodeQr, fname, extbname, datatextl, FieldType As String '欄位名稱
        Dim fid As String
        Dim IsQuery, IsDisplay, ISHplink, IsOrder, JoinConditions, WhereSql As String
        Dim strFieldquery As String
        Dim TbName, TbName2, tbAlias As String
        Dim i As Integer = 0
        ' Assigning Gid here does not clear a cached Pgid or FormType. On an instance used for
        ' another form earlier, those still belong to the earlier Gid.
        Gid = _Gid
        Dim gtbname As String = ModularService.GetTableName(Gid)
        Dim dbClass As BaseDataProvider = DbSelector.GetDbClass()
        Dim RowAttPrpSQL As String = ""
        Dim getSJoin As String = ""
        ' Only grid forms ("g") get a real row-disabled expression. Other types get the literal
        ' '', so the GridRowDisabled column exists in every result.
        If Me.FormType = "g" Then
            RowAttPrpSQL = GetGridDisabledSQL(gtbname)
        Else
            RowAttPrpSQL = "''"
        End If
        'Get Apfield Detail
        rows = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Replace(Gid, "'", "''") & "' and (isquery='1'  or isdisplay='1' )", "porder asc")

        sSelect = " select "
        For Each drFieldTmp In rows
            fid = drFieldTmp("fid")
            strCodeQr = drFieldTmp("codeft")
            fname = iMessage.GetTitle(drFieldTmp("titlekey1"), drFieldTmp("fname"))
            extbname = drFieldTmp("extbname")
            datatextl = drFieldTmp("datatextl")
            IsQuery = drFieldTmp("isquery")
            IsDisplay = drFieldTmp("isdisplay")
            FieldType = drFieldTmp("fieldtype")
            ISHplink = drFieldTmp("ishplink")
            strFieldquery = drFieldTmp("codeqr")
            IsOrder = drFieldTmp("isorder")
            JoinConditions = drFieldTmp("JoinConditions")

            ' Every selected field adds "table.fid," with its trailing comma. The hpstr column
            ' appended later is what keeps the select list valid.
            sSelect = sSelect & gtbname & "." & fid & ","

            Select Case DbSelector.DataBaseType
                Case DbSelector.DBType.SQLSERVER
                    '處理連結表顯示
                    If extbname <> "" And IsDisplay = "1" And datatextl <> "" Then
                        Dim iextbname As String = extbname
                        sSelect = sSelect & "" & iextbname & "." & datatextl & " as " & iextbname & "_" & datatextl & ", "

                        ' Join text is stored as parts separated by "@@". A part containing "#s"
                        ' is replaced by the user-profile item named by the text before its first
                        ' "#". For example, "deptid#s" becomes UserProfile.Items("deptid"), and
                        ' any other part is appended with a leading space.
                        Dim iJoinConditions() As String = Split(JoinConditions, "@@")

                        For Each iJoinCondition As String In iJoinConditions

                            If InStr(iJoinCondition, "#s") Then
                                sJoinTbTmp = sJoinTbTmp & UserProfile.Items(Split(iJoinCondition, "#")(0))
                            Else
                                sJoinTbTmp = sJoinTbTmp & " " & iJoinCondition
                            End If
                        Next
                    End If

                    ' Each queryable field on a grid form adds a marker "@@ fid#table#type#mode @@
                    ' and ". The type is str for string, date and month fields and int for all
                    ' others. For example, a string field name on emp with code "01" gives "@@
                    ' name#emp#str#single @@ and ". Unknown codes add nothing.
                    If Me.FormType = "g" And IsQuery = "1" Then
                        If strFieldquery = "01" Then                                    '區間單值查詢
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#single @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#single @@ and "
                            End If
                        ElseIf strFieldquery = "02" Then                                    '區間雙值查詢
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#between @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#between @@ and "
                            End If
                        ElseIf strFieldquery = "08" Then                                    '區間模糊單值查詢
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#like @@ and "

                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#like @@ and "
                            End If
                        ElseIf strFieldquery = "03" Then                                     '大于
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#more @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#more @@ and "
                            End If
                        ElseIf strFieldquery = "04" Then                                     '小于
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#little @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#little @@ and "
                            End If
                        End If
                    End If

                    ' On SQL Server the sort key uses the linked table name whenever extbname is
                    ' set, even if that field's linked column is not displayed.
                    If extbname = "" Then
                        TbName = gtbname
                    Else
                        TbName = extbname
                    End If

                    '序号查询条件
                    If IsOrder = "1" Then
                        If strFieldOrder = "" Then
                            strFieldOrder = " order by " & TbName & "." & fid & " asc "
                        Else
                            strFieldOrder = strFieldOrder & "," & TbName & "." & fid & " asc "
                        End If
                    ElseIf IsOrder = "2" Then
                        If strFieldOrder = "" Then
                            strFieldOrder = " order by " & TbName & "." & fid & " desc "
                        Else
                            strFieldOrder = strFieldOrder & "," & TbName & "." & fid & " desc "
                        End If
                    End If
                Case DbSelector.DBType.PgSql

                    '处理连接表显示
                    If extbname <> "" And IsDisplay = "1" And datatextl <> "" Then
                        ' On PostgreSQL the linked-table entry may carry an alias after a space.
                        ' For "dept d" the columns are read as d.col and aliased d_col; without a
                        ' space the whole name is used.
                        extbname = Trim(extbname)
                        If InStr(extbname, " ") Then
                            tbAlias = Split(extbname, " ")(1) '目前只取第二个
                        Else
                            tbAlias = extbname
                        End If
                        sSelect = sSelect & "" & tbAlias & "." & datatextl & " as " & tbAlias & "_" & datatextl & ", "

                        sJoinTb = ""
                        Dim JoinTbArr() As String = Split(JoinConditions, "@@")
                        For Each join As String In JoinTbArr
                            If InStr(join, "#s") Then
                                sJoinTb = sJoinTb & UserProfile.Items(Split(join, "#")(0))
                            Else
                                sJoinTb = sJoinTb & " " & join
                            End If
                        Next

                        ' Join text containing " join " is kept as an explicit join. Any other
                        ' text is treated as a plain condition: it goes into the WHERE clause with
                        ' " and ", and the linked table is added to the FROM list after a comma.
                        If InStr(sJoinTb.ToLower, " join ") Then    ' 支持join双连接表带等于=条件
                            sJoinTbTmp = sJoinTbTmp & sJoinTb
                        Else
                            sqlWhere = sqlWhere & " and " & sJoinTb
                            sSelectTb = sSelectTb & "," & extbname
                        End If
                    End If
                    ' PostgreSQL accepts only codes 01, 02 and 08 here. Codes 03 and 04 add no
                    ' marker on this database.
                    If Me.FormType = "g" And IsQuery = "1" Then
                        If strFieldquery = "01" Then           '区间单值查询
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#single @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#single @@ and "
                            End If

                        ElseIf strFieldquery = "02" Then      '区间双值查询
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#between @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#between @@ and "
                            End If
                        ElseIf strFieldquery = "08" Then       '区间『模糊』单值查询
                            If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#str#like @@ and "
                            Else
                                RowAttPrp = RowAttPrp & "@@ " & fid & "#" & gtbname & "#int#like @@ and "
                            End If

                        End If
                    End If

                    ' The alias is used as the sort table only when the linked column is actually
                    ' displayed; otherwise sorting falls back to the main table.
                    If extbname = "" Or IsDisplay <> "1" Or datatextl = "" Then
                        TbName2 = gtbname
                    Else
                        TbName2 = tbAlias
                    End If

                    '序号查询条件
                    If IsOrder = "1" Then
                        If strFieldOrder = "" Then
                            strFieldOrder = " order by " & TbName2 & "." & fid & " asc "
                        Else
                            strFieldOrder = strFieldOrder & "," & TbName2 & "." & fid & " asc "
                        End If
                    ElseIf IsOrder = "2" Then
                        If strFieldOrder = "" Then
                            strFieldOrder = " order by " & TbName2 & "." & fid & " desc "
                        Else
                            strFieldOrder = strFieldOrder & "," & TbName2 & "." & fid & " desc "
                        End If
                    End If
            End Select

        Next

        '释放内存
        drFieldTmp = Nothing
        rows = Nothing

        ' Len - 4 drops the final "and " from the marker list. For example, "@@
        ' name#emp#str#single @@ and " becomes " where @@ name#emp#str#single @@ ". When markers
        ' exist, sqlWhere keeps its leading " and" so it can be appended after them.
        If RowAttPrp <> "" Then
            RowAttPrp = " where " & Left(RowAttPrp, Len(RowAttPrp) - 4)
        ElseIf sqlWhere <> "" Then
            ' When there are no markers, Len - 4 drops the leading " and" of the first condition.
            ' For example, " and a.x=b.y" becomes " where  a.x=b.y".
            sqlWhere = " where " & Right(sqlWhere, Len(sqlWhere) - 4)
        End If

        ' The extra condition is added only on grid forms. Its first four characters are assumed
        ' to be a connector such as " and", because they are cut off when it has to open the WHERE
        ' clause itself.
        WhereSql = Business.Business.getWhereString(gtbname, Pgid, "")

        If Trim(WhereSql) <> "" And Me.FormType = "g" Then
            If Trim(RowAttPrp & sqlWhere) <> "" Then
                RowAttPrp = RowAttPrp & sqlWhere & " " & WhereSql & " "
            Else
                RowAttPrp = " where " & Right(WhereSql, Len(WhereSql) - 4) & " "
            End If
        Else
            RowAttPrp = RowAttPrp & sqlWhere
        End If

        ' When strFieldDisplay is empty, an empty hpstr column is still emitted, so the result
        ' always has the same column set.
        If strFieldDisplay <> "" Then
            strFieldDisplay = "'" & Right(strFieldDisplay, Len(strFieldDisplay) - 3) & " as hpstr,"

        Else

            strFieldDisplay = "'' as hpstr,"

        End If

        ' The parts are assembled in a fixed order: columns, hpstr, GridRowDisabled, the main
        ' table plus comma-joined tables, explicit joins, WHERE, then ORDER BY. Any "@@" markers
        ' are still in the returned text.
        Return sSelect & strFieldDisplay & RowAttPrpSQL & " as GridRowDisabled from " & gtbname & sSelectTb & " " & sJoinTbTmp & RowAttPrp & strFieldOrder
    End Function
#End Region

    ''' <summary>
    ''' Starts as a line break rather than empty.
    ''' </summary>
    Private FormJason As String = vbCrLf
    Private FormAllKeys As String = ""

    Private objRequestValue As System.Collections.Specialized.NameValueCollection

#Region "GRID查詢改變方式"
    Private _QueryWindowType As String = ""

#End Region

#Region "属性-GridCount"
    Private _GridCount As Integer
#End Region

#Region "属性-Grids"
    Private _Grids As List(Of iEditGridView)
#End Region

    ''' <summary>
    ''' Tracks whether the instance has already been disposed.
    ''' </summary>
    Private disposed As Boolean = False

End Class
