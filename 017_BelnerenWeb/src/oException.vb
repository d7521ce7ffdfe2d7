' Wraps another exception, writes it to the error log and picks a user-facing message from known
' database error codes. The constructor does all the work, except that under the Advance main
' license version it returns before logging or mapping anything. Message falls back to the wrapped
' exception's own message when no mapping applied, and ToString returns the wrapped exception's
' full text.
Imports Belneren.Web.Utility
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports Belneren.Web.BelnerenLicense

Public Class oException
    Inherits SystemException

    Private _InnerException As Exception = Nothing
    Private _oMessage As String = ""

    Public Sub New(ByVal MeInnerException As Exception)
        MyBase.New()
        _InnerException = MeInnerException

        'Default Enterprise
        If (New iLicenseReader).ProductVersionMain() = iModelVersion.Advance Then
            Exit Sub
        Else
            iMessage.ErrMsgLog(_InnerException.ToString())

            'DBError
            If TypeOf InnerException Is SqlException Then
                Dim sqlEx As SqlException = CType(InnerException, SqlException)

                ' SQL Server error 2627 yields the localized RecordExists text, and any number not
                ' listed yields Save_Failed.
                Select Case sqlEx.Number
                    Case 2627 'Violation of UNIQUE KEY constraint
                        _oMessage = iMessage.GetString("RecordExists")
                    Case 2601 'Cannot insert duplicate key row in object with unique index
                        _oMessage = "不能在具有唯一索引的行上插入重復鍵"
                    Case Else
                        _oMessage = iMessage.GetString("Save_Failed")
                End Select


            ElseIf TypeOf InnerException Is Npgsql.PostgresException Then
                Dim pgEx As Npgsql.PostgresException = CType(InnerException, Npgsql.PostgresException)
                ' Matches PostgreSQL SQLSTATE codes. 23505, a unique violation, shares the
                ' RecordExists text with SQL Server 2627, and unlisted states fall back to
                ' Save_Failed.
                Select Case pgEx.SqlState
                    Case "23505"
                        _oMessage = iMessage.GetString("RecordExists")
                    Case "23503" ' 定義外鍵時, 但值不存在
                        _oMessage = "違反外鍵約束！"
                    Case "23502"
                        _oMessage = "違反非空！"
                    Case "23514" 'Check 條件 Testttt 是 check(Price>500 OR Price <= 0)
                        _oMessage = "違反檢查約束！"
                    Case "22003" 'TinyInt [-128 -127]
                        _oMessage = "數字值超出範圍！"
                    Case "22026" 'aa Char(1)存儲 aa
                        _oMessage = "字符串長度不匹配！"
                    Case "22001"
                        _oMessage = "字符串數據右邊被截斷！"
                    Case "22027"
                        _oMessage = "字符串截斷錯誤！"
                    Case "22024"
                        _oMessage = "未结束的 C 字串！"
                    Case "2200F"
                        _oMessage = "零長度的字符串！"
                    Case "22004"
                        _oMessage = "不允許空值！"
                    Case Else
                        _oMessage = iMessage.GetString("Save_Failed")
                End Select

            ElseIf TypeOf InnerException Is System.Data.OracleClient.OracleException Then

            ElseIf TypeOf InnerException Is MySql.Data.MySqlClient.MySqlException Then
            ElseIf TypeOf InnerException Is System.Data.OleDb.OleDbException Then

            End If

        End If
    End Sub

    Public ReadOnly Property InnerException() As Exception
        Get
            Return _InnerException
        End Get
    End Property

    Public Overrides ReadOnly Property Message() As String
        Get
            ' Fills the message from the inner exception on first read, and the value then stays
            ' cached in _oMessage.
            If String.IsNullOrEmpty(_oMessage) Then
                _oMessage = _InnerException.Message
            End If
            Return _oMessage
        End Get
    End Property

    ''' <summary>
    ''' Returns the inner exception's full text, including its stack trace, instead of this
    ''' wrapper's.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _InnerException.ToString()
    End Function
End Class
