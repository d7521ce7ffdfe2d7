Imports System.Collections.Specialized
Imports Belneren.Web.Business

''' <summary>
''' 統計分析(交叉表)的基底:024的SqlAnalyzer、PgSqlAnlayzer依它產生查詢表單(GenerateInputTable)與
''' 交叉報表(GenerateReportTable)。欄位值、SQL代換與連動沿用Hdb的規則。
''' </summary>
Public MustInherit Class iAnalyzer

    ''' <summary>
    ''' Tells GetTrueUrl which of a cell's row and column values belong in its drill-down link.
    ''' </summary>
    Public Enum SumType
        NoSum = 0 '明細格
        HorizontalSum = 1 '列合計
        VerticalSum = 2 '欄合計
        AllSum = 3 '總計
    End Enum

    Private _Gid As String
    Public Overridable Property Gid() As String
        Get
            Return _Gid
        End Get
        Set(ByVal value As String)
            _Gid = value
        End Set
    End Property

    Private _Pgid As String
    Public Property Pgid() As String
        Get
            ' Looked up from Gid on first read and cached while non-empty; setting Pgid directly
            ' overrides the lookup.
            If _Pgid = "" And _Gid <> "" Then _Pgid = ModularService.GetPgid(_Gid)
            Return _Pgid
        End Get
        Set(ByVal value As String)
            _Pgid = value
        End Set
    End Property

    Private _FormTable As Table
    Public Overridable Property FormTable() As Table
        Get
            Return _FormTable
        End Get
        Set(ByVal value As Table)
            _FormTable = value
        End Set
    End Property

    Private _ReportTable As Table
    Public Overridable Property ReportTable() As Table
        Get
            Return _ReportTable
        End Get
        Set(ByVal value As Table)
            _ReportTable = value
        End Set
    End Property

    ''' <summary>
    ''' 第一次載入(非PostBack)
    ''' </summary>
    Public NewLoad As Boolean = True

    ''' <summary>
    ''' 各欄位(apfield.NextLevelLink)的下一層連結,由GenerateReportTable填入
    ''' </summary>
    Public NextLevelLink As New NameValueCollection

    Public MustOverride Function GenerateInputTable(ByVal PostBack As Boolean) As NameValueCollection
    Public MustOverride Function GenerateReportTable(ByVal RequestParams As NameValueCollection, ByVal SumName As String) As NameValueCollection

    ''' <summary>
    ''' Each call builds a fresh Hdb with this analyzer's Gid, Pgid and input table and form type
    ''' QU, so the helpers below follow Hdb's field, SQL and cascading rules.
    ''' </summary>
    Private Function AsHdb() As Hdb
        Dim h As New Hdb
        h.Gid = Gid
        h.Pgid = Pgid
        h.FormType = "QU"
        h.FormTable = FormTable
        Return h
    End Function

    ''' <summary>
    ''' Has an event handler's signature so it can be attached to controls of the input table; it
    ''' forwards to Hdb.HandlePostBack.
    ''' </summary>
    Protected Sub HandlePostBack(ByVal sender As Object, ByVal e As EventArgs)
        AsHdb().HandlePostBack(sender, e)
    End Sub

    Protected Function GetRealSQL(ByVal SqlString As String, ByVal NewLoad As Boolean, ByVal Table As Table, ByVal FieldsAndValue As NameValueCollection) As String
        Return AsHdb().GetRealSQL(SqlString, NewLoad, Table, FieldsAndValue)
    End Function

    Protected Function GetValueFromTable(ByVal fid As String) As String
        Return AsHdb().GetValueFromTable(fid)
    End Function

    Protected Function GetSqlResult(ByVal SqlString As String, ByVal FieldsAndValue As NameValueCollection) As String
        Return AsHdb().GetSqlResult(SqlString, FieldsAndValue)
    End Function

    Protected Function getControlText(ByVal DDLConditions As String, ByVal ExTableName As String, ByVal DataValueD As String, ByVal DataTextD As String, ByVal DefaultValue As String, ByVal FieldsValue As NameValueCollection, Optional ByVal NewLoad As Boolean = True) As String
        Return AsHdb().getControlText(DDLConditions, ExTableName, DataValueD, DataTextD, DefaultValue, FieldsValue, NewLoad)
    End Function

    ''' <summary>
    ''' 報表格的格式字串({0}為值):第Index個合計欄位有NextLevelLink時,連到下一層並帶上該格的列(VField)、
    ''' 欄(HField)值;合計格不帶被合計的那一邊
    ''' </summary>
    Protected Function GetTrueUrl(ByVal Type As SumType, ByVal RequestParams As NameValueCollection, ByVal VKey As String, ByVal HKey As String, ByVal Index As Integer) As String
        ' SumField is a comma-separated list of sum field names and Index picks one; an
        ' out-of-range index or a field without a NextLevelLink gives the bare value format.
        Dim SumFields() As String = Split(RequestParams("SumField"), ",")
        If Index < 0 Or Index > SumFields.Length - 1 Then Return "{0}"
        Dim link As String = NextLevelLink(SumFields(Index))
        If Trim(link) = "" Then Return "{0}"
        Dim url As String = link & IIf(link.IndexOf("?") > -1, "&", "?")
        ' Detail and row-total cells carry the row value, detail and column-total cells the column
        ' value, the grand total neither.
        If Type = SumType.NoSum Or Type = SumType.HorizontalSum Then url &= RequestParams("VField") & "=" & HttpUtility.UrlEncode(VKey) & "&"
        If Type = SumType.NoSum Or Type = SumType.VerticalSum Then url &= RequestParams("HField") & "=" & HttpUtility.UrlEncode(HKey) & "&"
        url &= "RenderMode=link"
        ' Braces are doubled so String.Format leaves the URL intact; SumField qty,amt, Index 1,
        ' link r2.aspx?x=1, VField cust, HField mon and a NoSum cell with A and 03 give
        ' r2.aspx?x=1&cust=A&mon=03&RenderMode=link.
        Return "<a href=""" & url.Replace("{", "{{").Replace("}", "}}") & """>{0}</a>"
    End Function

End Class
