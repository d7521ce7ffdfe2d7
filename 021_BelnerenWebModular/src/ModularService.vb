Imports System.Configuration
Imports Belneren.Web.Data

''' <summary>
''' Shared lookups over the apmodel, apmodelg and apfield configuration tables through iXdb. Each
''' single-row lookup throws an Exception naming the key and table when no row is found, so callers
''' get either a value or an error.
''' </summary>
Public Class ModularService


#Region "Get something"

    ''' <summary>
    ''' Returns the tbname column of the apmodelg row keyed by the group ID.
    ''' </summary>
    Shared Function GetTableName(ByVal gid As String) As String
        '---------------------------------------------------------------
        'Function:       Get the TableName to access the database
        'Argument(s):    Group's ID
        'Return Value:   TableName.      
        '-----------------------------------------------------------------
        Dim drTemp As DataRow
        drTemp = iXdb.SelectSingleRecord("apmodelg", gid)
        If drTemp Is Nothing Then
            Throw New Exception("Can't find the TableName with " & gid & " in apmodelg table")
        End If
        Return drTemp("tbname")
    End Function


    Shared Function GetPgHandle(ByVal codept As String) As String
        '------------------------------------------------------------
        'Function:       Get the Page Handle with the Page Type
        'Argument(s):    Page Type.
        'Return Value:   Page Handle
        '-------------------------------------------------------------
        Dim PgHandle As String
        ' Only the codes "01" to "07" are mapped. Any other code leaves PgHandle as Nothing and
        ' returns it.
        Select Case codept
            Case "01"
                PgHandle = "pghandle1.aspx"
            Case "02"
                ' On a String that is still Nothing, += gives just the right-hand text. Each case
                ' therefore returns only its own page name, the same as "01".
                PgHandle += "pghandle2.aspx"
            Case "03"
                PgHandle += "pghandleb.aspx"
            Case "04"
                PgHandle += "pghandles.aspx"
            Case "05"
                PgHandle += "pghandler.aspx"
            Case "06"
                PgHandle += "pghandle3.aspx"
            Case "07"
                PgHandle += "pghandle4.aspx"
        End Select
        Return PgHandle
    End Function

    Shared Function GetPid(ByVal pgid As String) As String
        '------------------------------------------------------------
        'Function:       Get the Pid with the PgID
        'Argument(s):    PgID.
        'Return Value:   Pid
        '-------------------------------------------------------------
        Dim drTemp As DataRow
        ' Reads the pid column of the apmodel row keyed by the page ID.
        drTemp = iXdb.SelectSingleRecord("apmodel", pgid)
        If drTemp Is Nothing Then
            Throw New Exception("Can't find the Pid with " & pgid & " in apmodel table")
        End If
        Return drTemp("pid")
    End Function

    Shared Function GetPgid(ByVal gid As String) As String
        '------------------------------------------------------------
        'Function:       Get the PgID with the Group's ID
        'Argument(s):    Group's ID.
        'Return Value:   PgID
        '-------------------------------------------------------------
        Dim drTemp As DataRow
        drTemp = iXdb.SelectSingleRecord("apmodelg", gid)
        If drTemp Is Nothing Then
            Throw New Exception("Can't find the Pgid with " & gid & " in apmodelg table")
        End If
        Return drTemp("pgid")
    End Function

    Shared Function GetGid(ByVal pgid As String, ByVal formtype As String) As String
        '------------------------------------------------------------
        'Function:       Get the Group's ID with the PgID and the Form Type
        'Argument(s):    PgID, Form Type.
        'Return Value:   Group's ID
        '-------------------------------------------------------------
        Const TableName As String = "apmodelg"
        Dim drGid As DataRow()
        ' Single quotes are doubled so each value stays a literal inside the filter. When several
        ' rows match, only the first row's gid is returned.
        drGid = iXdb.SelectRecords(TableName, "pgid='" & Replace(pgid, "'", "''") & "' and formtype='" & Replace(formtype, "'", "''") & "'")
        If drGid Is Nothing Then
            Throw New Exception("Can't find the Gid with pgid='" & pgid & "' and formtype='" & formtype & "' in apmodelg table")
        End If
        Return drGid(0)("gid")
    End Function

    Shared Function GetFormType(ByVal gid As String) As String
        '------------------------------------------------------------
        'Function:       Get the Form Type with the Group's ID
        'Argument(s):    Group's ID.
        'Return Value:   Form Type
        '-------------------------------------------------------------
        Dim drTemp As DataRow
        drTemp = iXdb.SelectSingleRecord("apmodelg", gid)
        If drTemp Is Nothing Then
            Throw New Exception("Can't find the FormType with " & gid & " in apmodelg table")
        End If
        Return drTemp("formtype")
    End Function

    Shared Function GetPageType(ByVal pgid As String) As String
        '------------------------------------------------------------
        'Function:       Get the PageTypes with the PgID
        'Argument(s):    PgID.
        'Return Value:   PageTypes.
        '-------------------------------------------------------------
        Dim drTemp As DataRow
        drTemp = iXdb.SelectSingleRecord("apmodel", pgid)
        If drTemp Is Nothing Then
            Throw New Exception("Can't find the PageTypes with " & pgid & " in apmodel table")
        End If
        ' The codept column holds the page type code that GetPgHandle maps to a handler page.
        Return drTemp("codept")
    End Function

    Shared Function GetApplicatioType(ByVal gid As String) As String
        '------------------------------------------------------------
        'Function:       Get the Application Type with the Group's ID
        'Argument(s):    Group's ID.
        'Return Value:   Application Type.
        '-------------------------------------------------------------
        Dim drTemp As DataRow
        drTemp = iXdb.SelectSingleRecord("apmodelg", gid)
        If drTemp Is Nothing Then
            Throw New Exception("Can't find the ApplicatioType with " & gid & " in apmodel table")
        End If
        Return drTemp("codeap")
    End Function


    ''' <summary>
    ''' Returns every apmodelg group row that shares the given page ID.
    ''' </summary>
    Shared Function GetApChildren(ByVal pgid As String) As DataRow()
        '----------------------------------------------------------
        'Function:      Get the Children
        'Argument(s):   the ID of Parent.
        'Return Value:  the Children
        '---------------------------------------------------------

        Dim drTmp As DataRow()
        'Get the Pages which are the Children of the current Parent
        drTmp = iXdb.SelectRecords("apmodelg", "pgid='" & Replace(pgid, "'", "''") & "'")
        If drTmp Is Nothing Then
            Throw New Exception("Can't find the Children with the parent ID:" & pgid & " in apmodelg table")
        End If
        Return drTmp
    End Function

    Shared Function GetFieldType(ByVal Gid As String, ByVal Fid As String) As String
        Dim driTemp As DataRow
        ' The key is passed field ID first, then group ID. The three apfield readers all use this
        ' order.
        driTemp = iXdb.SelectSingleRecord("apfield", New String() {Fid, Gid})
        If driTemp Is Nothing Then
            Throw New Exception("Can't find the FieldType with '" & Gid & "' and '" & Fid & "' in apfield table")
        End If
        Return driTemp("codeft")
    End Function

    ''' <summary>
    ''' Same row as GetFieldType, but returns the fieldtype column instead of codeft.
    ''' </summary>
    Shared Function GetFieldTypeA(ByVal Gid As String, ByVal Fid As String) As String
        Dim driTemp As DataRow
        driTemp = iXdb.SelectSingleRecord("apfield", New String() {Fid, Gid})
        If driTemp Is Nothing Then
            Throw New Exception("Can't find the FieldType with '" & Gid & "' and '" & Fid & "' in apfield table")
        End If
        Return driTemp("fieldtype")
    End Function
    ''' <summary>
    ''' Same row as GetFieldType, but returns the definedf column.
    ''' </summary>
    Shared Function GetDefineDF(ByVal Gid As String, ByVal Fid As String) As String
        Dim driTemp As DataRow
        driTemp = iXdb.SelectSingleRecord("apfield", New String() {Fid, Gid})
        If driTemp Is Nothing Then
            Throw New Exception("Can't find the FieldType with '" & Gid & "' and '" & Fid & "' in apfield table")
        End If
        Return driTemp("definedf")
    End Function

    ''' <summary>
    ''' The DatabaseType appSetting must be exactly "sqlserver" or "oracle", compared
    ''' case-sensitively. Any other value, or a missing key, throws. Each call creates a new service
    ''' instance.
    ''' </summary>
    Shared Function GetDbService() As ModularDB
        Dim _DB As ModularDB = Nothing, _DBType As String = ConfigurationSettings.AppSettings("DatabaseType")

        If _DBType = "sqlserver" Then
            _DB = New SqlDB
        ElseIf _DBType = "oracle" Then
            _DB = New OracleDB
        Else
            Throw New Exception("The " & ConfigurationSettings.AppSettings("DatabaseType") & " database is not supported by this version!")
        End If

        Return _DB
    End Function


#End Region


End Class
