' Builds a document number from a per-program rule and a per-series counter, then lets the caller
' advance that counter once the number is used. GetAutoID reads the rule from apsetidh by Pgid and
' makes a prefix from inDate. It reads the current apseries counter for CompID, Hid and Prefix and
' returns Hid & Prefix & zero-padded next serial in AutoID, without writing anything. UpddateHid
' then raises that same counter, or creates it at 1, so it must get the same object after
' GetAutoID has set Prefix.
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Public Class iAutoID
    Dim strCompid, strHid As String
    Property CompID() As String
        Get
            ' An unset or empty company falls back to Business.Compid, so callers set it only to
            ' number under another company.
            If strCompid Is Nothing Or strCompid = "" Then
                Return Business.Compid
            Else
                Return strCompid
            End If
        End Get
        Set(ByVal Value As String)
            strCompid = Value
        End Set
    End Property
    Property Hid() As String
        Get
            Return strHid
        End Get
        Set(ByVal Value As String)
            strHid = Value
        End Set
    End Property
    ''' <summary>
    ''' Keys the apsetidh lookup, and is stored as prg_name when UpddateHid creates a series row.
    ''' </summary>
    Property Pgid() As String = ""
    Dim strPrefix, strinDate, strAutoID As String
    Property Prefix() As String
        Get
            Return strPrefix
        End Get
        Set(ByVal Value As String)
            strPrefix = Value
        End Set
    End Property
    Property inDate() As String
        Get
            Return strinDate
        End Get
        Set(ByVal Value As String)
            strinDate = Value
        End Set
    End Property
    Property AutoID() As String
        Get
            Return strAutoID
        End Get
        Set(ByVal Value As String)
            strAutoID = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted literals that the queries
    ''' below build.
    ''' </summary>
    Private Shared Function SqlQuote(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    Public Shared Function GetAutoID(ByVal objAutoID As iAutoID) As iAutoID
        Dim DBClass As BaseDataProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
        Dim inSno As Integer
        Dim codeType As String
        Dim chid As Integer
        Dim cserial As String

        Dim dr As System.Data.IDataReader = Nothing
        Dim sql As String
        ' Only the null-to-empty function differs per database; Access reads hid as it is.
        Select Case DbSelector.DataBaseType

            Case DbSelector.DBType.SqlServer
                sql = "select codegd,hidsno,isnull(hid,'') from apsetidh where prg_name = '" & SqlQuote(objAutoID.Pgid) & "'"
            Case DbSelector.DBType.Oracle
                sql = "select codegd,hidsno,NVL(hid,'') from apsetidh where prg_name = '" & SqlQuote(objAutoID.Pgid) & "'"
            Case DbSelector.DBType.MySql
                sql = "select codegd,hidsno,ifnull(hid,'') from apsetidh where prg_name = '" & SqlQuote(objAutoID.Pgid) & "'"
            Case DbSelector.DBType.Access
                sql = "select codegd,hidsno,hid from apsetidh where prg_name = '" & SqlQuote(objAutoID.Pgid) & "'"
            Case DbSelector.DBType.PgSql
                sql = "select codegd,hidsno,coalesce(hid,'') from apsetidh where prg_name = '" & SqlQuote(objAutoID.Pgid) & "'"
            Case Else
                sql = "select codegd,hidsno,isnull(hid,'') from apsetidh where prg_name = '" & SqlQuote(objAutoID.Pgid) & "'"
        End Select

        Try
        dr = DBClass.GetDataReader(sql)
        ' With no rule row for the program, numbering uses code 4 and a four-digit serial.
        If dr.Read() Then
            codeType = dr.GetString(0)
            chid = dr.GetInt32(1)
        Else
            codeType = "4"
            chid = 4
        End If
        dr.Close()
        If objAutoID.inDate = "" Then objAutoID.inDate = iDateFunctions.Today()
        ' Slashes are stripped so that date strings of length 7 or 8 are matched below; other
        ' lengths set no prefix in cases 3 to 5.
        objAutoID.inDate = Replace(objAutoID.inDate, "/", "")
        ' The prefix skips the first one or two characters of the date. For example, case 3 with
        ' "12345678" gives "34". Case 2 clears the prefix, and codes outside 1 to 5 keep whatever
        ' prefix the caller set.
        Select Case codeType
            Case "1"
                objAutoID.AutoID = objAutoID.Hid
            Case "2"
                objAutoID.Prefix = ""
            Case "3"
                If Len(objAutoID.inDate) = 7 Then objAutoID.Prefix = Mid(objAutoID.inDate, 2, 2)
                If Len(objAutoID.inDate) = 8 Then objAutoID.Prefix = Mid(objAutoID.inDate, 3, 2)
            Case "4"
                If Len(objAutoID.inDate) = 7 Then objAutoID.Prefix = Mid(objAutoID.inDate, 2, 4)
                If Len(objAutoID.inDate) = 8 Then objAutoID.Prefix = Mid(objAutoID.inDate, 3, 4)
            Case "5"
                If Len(objAutoID.inDate) = 7 Then objAutoID.Prefix = Mid(objAutoID.inDate, 2, 6)
                If Len(objAutoID.inDate) = 8 Then objAutoID.Prefix = Mid(objAutoID.inDate, 3, 6)
        End Select
        If codeType <> "1" Then
            sql = "select sno from apseries where compid = '" & SqlQuote(objAutoID.CompID) & "'"
            sql = sql & " and billid = '" & SqlQuote(objAutoID.Hid) & "'"
            sql = sql & " and prefix = '" & SqlQuote(objAutoID.Prefix) & "'"
            dr = DBClass.GetDataReader(sql)

            If dr.Read() Then
                ' This only reads the counter. It is stored by UpddateHid, which must get the same
                ' CompID, Hid and Prefix: one counter a series, whichever program numbers in it.
                inSno = (CType(dr.GetValue(0), Integer)) + 1
            Else
                inSno = 1

            End If
            dr.Close()
            ' Keeps the rightmost chid digits: serial 7 with chid 4 gives "0007", while serial
            ' 12345 gives "2345".
            cserial = Microsoft.VisualBasic.Right("000000000000000000000000000000000000" & inSno.ToString, chid)
            objAutoID.AutoID = objAutoID.Hid & objAutoID.Prefix & cserial

            Return objAutoID
        Else
            objAutoID.AutoID = objAutoID.Hid
            Return objAutoID
        End If
        Finally
            If dr IsNot Nothing Then dr.Close()
            DBClass.Disconnect()
        End Try

    End Function
    ''' <summary>
    ''' Opens its own connection and closes it after the update and any insert.
    ''' </summary>
    Public Shared Sub UpddateHid(ByVal objAutoID As iAutoID)
        Dim DBClass As BaseDataProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
        Dim sql As String
        Dim inRet As Integer

        sql = "update apseries set sno = sno + 1"
        sql = sql & " where compid = '" & SqlQuote(objAutoID.CompID) & "'"
        sql = sql & " and billid = '" & SqlQuote(objAutoID.Hid) & "'"
        sql = sql & " and prefix = '" & SqlQuote(objAutoID.Prefix) & "'"

        inRet = DBClass.ExecuteSQL(sql)

        ' No row was updated, so this series is new and starts at 1, which matches the serial
        ' GetAutoID gives when it finds no row.
        If inRet = 0 Then
            sql = "insert into apseries (compid,billid,prefix,sno,prg_name) values ('" & SqlQuote(objAutoID.CompID) & "','" & SqlQuote(objAutoID.Hid) & "', '" & SqlQuote(objAutoID.Prefix) & "',1,'" & SqlQuote(objAutoID.Pgid) & "')"
            DBClass.ExecuteSQL(sql)
        End If
        DBClass.Disconnect()
    End Sub
    ''' <summary>
    ''' Runs both statements on the caller's command and leaves its connection open for the caller.
    ''' </summary>
    Public Shared Sub UpddateHid(ByVal objAutoID As iAutoID, ByVal SqlCommand As System.Data.IDbCommand)
        Dim sql As String
        Dim inRet As Integer

        sql = "update apseries set sno = sno + 1"
        sql = sql & " where compid = '" & SqlQuote(objAutoID.CompID) & "'"
        sql = sql & " and billid = '" & SqlQuote(objAutoID.Hid) & "'"
        sql = sql & " and prefix = '" & SqlQuote(objAutoID.Prefix) & "'"

        Try
            SqlCommand.CommandText = sql

            inRet = SqlCommand.ExecuteNonQuery()

            If inRet = 0 Then
                sql = "insert into apseries (compid,billid,prefix,sno,prg_name) values ('" & SqlQuote(objAutoID.CompID) & "','" & SqlQuote(objAutoID.Hid) & "', '" & SqlQuote(objAutoID.Prefix) & "',1,'" & SqlQuote(objAutoID.Pgid) & "')"
                SqlCommand.CommandText = sql
                SqlCommand.ExecuteNonQuery()

            End If
        Catch ex As Exception
            ' Failures are logged with the failing statement and are not rethrown, so the caller
            ' is not told that the counter may be unchanged.
            iMessage.ErrMsgLog(sql & vbNewLine & ex.Message & vbNewLine)
        End Try

    End Sub
End Class
