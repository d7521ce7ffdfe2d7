' Picks the concrete data-access class from the DatabaseType application setting, compared in
' lower case against sqlserver, oracle and pgsql, and throws for any other value. The
' parameterless GetDbClass uses each class's default constructor, while the overload passes a
' connection string through. DataBaseType maps the same setting to an enum. The setting is read
' afresh on every call, so no choice is kept between calls.
Imports System.Configuration

Namespace Data
Public Class DbSelector
    ''' <summary>
    ''' Written on each DataBaseType read and returned straight away, so it carries nothing useful
    ''' between reads.
    ''' </summary>
    Private Shared _DataBaseType As DBType

    Public Shared Function GetDbClass() As iMdb

        Dim _DB As iMdb = Nothing
        Dim DBType As String

        ' A missing DatabaseType key makes AppSettings return Nothing, so ToLower throws a
        ' NullReferenceException instead of the unsupported-database message.
        DBType = ConfigurationSettings.AppSettings("DatabaseType").ToLower()

        If DBType = "sqlserver" Then
            _DB = New iSqldb()
        ElseIf DBType = "oracle" Then
            _DB = New iOrdb()
        ElseIf DBType = "pgsql" Then
            _DB = New iPgdb()
        Else
            Throw New Exception("The " & ConfigurationSettings.AppSettings("DatabaseType") & _
                                " database is not supported by this version!")
        End If

        Return _DB
    End Function

    Public Shared Function GetDbClass(ByVal ConnectionString As String) As iMdb

        Dim _DB As iMdb = Nothing
        Dim DBType As String

        DBType = ConfigurationSettings.AppSettings("DatabaseType").ToLower()

        If DBType = "sqlserver" Then
            _DB = New iSqldb(ConnectionString)
        ElseIf DBType = "oracle" Then
            _DB = New iOrdb(ConnectionString)
        ElseIf DBType = "pgsql" Then
            _DB = New iPgdb(ConnectionString)
        Else
            Throw New Exception("The " & ConfigurationSettings.AppSettings("DatabaseType") & _
                                " database is not supported by this version!")
        End If
        Return _DB
    End Function

    Public Enum DBType
        ''' <summary>
        ''' The values are not contiguous: PgSql is 5, so converting integers back to this enum
        ''' cannot assume a 0 to 2 range.
        ''' </summary>
        SQLServer = 0
        Oracle = 1
        PgSql = 5
    End Enum

    Public Shared ReadOnly Property DataBaseType() As DBType
        Get
            Dim dbTypeName As String = ConfigurationSettings.AppSettings("DatabaseType").ToLower()

            If dbTypeName = "sqlserver" Then
                _DataBaseType = DBType.SQLServer
            ElseIf dbTypeName = "oracle" Then
                _DataBaseType = DBType.Oracle
            ElseIf dbTypeName = "pgsql" Then
                _DataBaseType = DBType.PgSql
            Else
                Throw New Exception("The " & ConfigurationSettings.AppSettings("DatabaseType") & _
                                    " database is not supported by this version!")
            End If

            Return _DataBaseType
        End Get

    End Property
End Class
End Namespace
