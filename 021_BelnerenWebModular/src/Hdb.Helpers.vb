Imports System.Collections.Specialized
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls

''' <summary>
''' Hdb的共用輔助:SQL中@@標記的代換、欄位型別、表單欄位值、SQL結果
''' </summary>
Partial Public Class Hdb

    ''' <summary>
    ''' 代換SQL中的@@fid#r@@(欄位值)、@@fid#e@@(區間終值,空白為zzz…)、@@key#s@@(使用者資料)。
    ''' 欄位值先取FieldsAndValue,沒有時取Table中同ID的控制項
    ''' </summary>
    Public Function GetRealSQL(ByVal SqlString As String, ByVal NewLoad As Boolean, ByVal Table As Table, ByVal FieldsAndValue As NameValueCollection) As String
        Dim s As String = ""
        ' Splitting on "@@" gives literal text and token pieces in turn. "a='@@dept#r@@'" gives
        ' "a='", "dept#r" and "'", and the middle piece becomes dept's value. A piece with no
        ' #r/#e/#s suffix (case-insensitive) is copied as it is, with its @@ markers removed.
        For Each v As String In Split(SqlString, "@@")
            If v.ToLower.EndsWith("#r") Then
                ' Single quotes are doubled so the value stays inside a single-quoted SQL literal.
                s &= Replace(FieldValue(v.Split("#")(0), Table, FieldsAndValue), "'", "''")
            ElseIf v.ToLower.EndsWith("#e") Then
                Dim str As String = FieldValue(v.Split("#")(0), Table, FieldsAndValue)
                ' Trim means a value made only of spaces also counts as blank.
                If Trim(str) = "" Then str = "zzzzzzzzzzzzzzzzzzzzzzzzzzzzzzz"
                s &= Replace(str, "'", "''")
            ElseIf v.ToLower.EndsWith("#s") Then
                ' Convert.ToString turns a missing profile item into "".
                s &= Replace(Convert.ToString(UserProfile.Items(v.Split("#")(0))), "'", "''")
            Else
                s &= v
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' The fid is trimmed. FieldsAndValue wins, then an iWebControl with that ID in Table. A
    ''' missing control, or one that is not an iWebControl, gives "".
    ''' </summary>
    Private Function FieldValue(ByVal fid As String, ByVal Table As Table, ByVal FieldsAndValue As NameValueCollection) As String
        fid = Trim(fid)
        If FieldsAndValue IsNot Nothing AndAlso FieldsAndValue(fid) IsNot Nothing Then Return FieldsAndValue(fid)
        If Table IsNot Nothing Then
            Dim c As Control = Table.FindControl(fid)
            If TypeOf c Is iWebControl Then Return CType(c, iWebControl).iValue
        End If
        Return ""
    End Function

    ''' <summary>
    ''' apfield.fieldtype對應控制項的資料型別
    ''' </summary>
    Public Function GetFieldType(ByVal FieldType As String) As iItemType
        ' Case and surrounding spaces are ignored. "idy" maps like "int", and unknown or empty
        ' types become strings.
        Select Case LCase(Trim(FieldType))
            Case "int", "idy"
                Return iItemType.ItemIsInt
            Case "intmoney"
                Return iItemType.ItemIsIntegerMoney
            Case "money"
                Return iItemType.ItemIsMoney
            Case "numeric"
                Return iItemType.ItemIsNumeric
            Case "date"
                Return iItemType.ItemIsDate
            Case "month"
                Return iItemType.ItemIsMonth
            Case Else
                Return iItemType.ItemIsString
        End Select
    End Function

    ''' <summary>
    ''' 表單(FormTable)中欄位fid的值
    ''' </summary>
    Public Function GetValueFromTable(ByVal fid As String) As String
        Return FieldValue(fid, _FormTable, Nothing)
    End Function

    ''' <summary>
    ''' 執行代換後的SQL,傳回第一列第一欄
    ''' </summary>
    Public Function GetSqlResult(ByVal SqlString As String, ByVal Table As Table) As String
        Return SqlResult(GetRealSQL(SqlString, True, Table, Nothing))
    End Function

    ''' <summary>
    ''' Unlike the overload above, values come from FieldsAndValue first and then from _FormTable.
    ''' </summary>
    Public Function GetSqlResult(ByVal SqlString As String, ByVal FieldsAndValue As NameValueCollection) As String
        Return SqlResult(GetRealSQL(SqlString, False, _FormTable, FieldsAndValue))
    End Function

    Private Function SqlResult(ByVal sql As String) As String
        Dim db As BaseDataProvider = DbSelector.GetDbClass
        Try
            ' A Nothing or DBNull result becomes an empty string.
            Return Convert.ToString(db.ExecuteScalar(sql))
        Finally
            ' The provider is disposed even when the query throws.
            db.Dispose()
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only drops references. The objects themselves are not disposed here.
        _FormTable = Nothing
        _Grid = Nothing
        _GridView = Nothing
        _DataPanel = Nothing
        _Page = Nothing
    End Sub

End Class
