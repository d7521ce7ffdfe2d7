' Chooses which database provider and processing objects the data layer uses, driven by the
' DatabaseType application setting. The DataBaseType property re-reads and parses that setting on
' every access. The GetDbClass and GetDbProcess factories switch on either that property or a
' caller-supplied type to construct a concrete BaseDataProvider or BaseDataProcess. Each
' local-branch factory call records the type it used in a shared field, and ParameterHead reads
' that field, so the parameter prefix follows whichever factory ran last rather than the
' configuration. A service type flag sends every factory to web-based implementations when it is
' Remote.
Imports System.Configuration

Namespace DataAccess
    ''' <summary>
    ''' Database processing selector.
    ''' </summary>
    Public Class DbSelector

        ''' <summary>
        ''' The service type enumeration.
        ''' </summary>
        Public Enum iServiceType
            Local = 0
            Remote = 1
        End Enum

        ''' <summary>
        ''' The database type enumeration.
        ''' </summary>
        Public Enum DBType
            ''' <summary>
            ''' Only the first six members, SQLServer through PgSql, can come from configuration or
            ''' be built by the factories; the rest fall into the Case Else branches.
            ''' </summary>
            SQLServer = 0
            Oracle = 1
            MySql = 2
            AS400 = 3
            OleDb = 4
            PgSql = 5
            sqlServer2008 = 6
            Access = 7
            Hive = 8
            MongoDB = 9
            Sybase = 10 ' 019 GEN0204: same SQL syntax as SQL Server
        End Enum

        ''' <summary>
        ''' Declared without an access modifier, so it is private; nothing in this class assigns it,
        ''' so ServiceType stays Local and the factories take their local branches.
        ''' </summary>
        Shared _ServiceType As DbSelector.iServiceType = DbSelector.iServiceType.Local

        ''' <summary>
        ''' Common service type.
        ''' </summary>
        Public Shared ReadOnly Property ServiceType() As DbSelector.iServiceType
            Get
                Return DbSelector._ServiceType
            End Get
        End Property

        ''' <summary>
        ''' Shared initializers run in declaration order, so this one calls DataBaseType, and so
        ''' reads the configuration, when the class is first used; the DatabaseType setting must
        ''' exist and name a supported type for that to succeed. Afterwards it holds the type chosen
        ''' by the most recent factory call.
        ''' </summary>
        Private Shared DataBaseType_Changed As DBType = DataBaseType
        ''' <summary>
        ''' A cache written on each DataBaseType read; its SQLServer initial value is assigned after
        ''' DataBaseType_Changed has already been initialized and is overwritten on the next read.
        ''' </summary>
        Private Shared _DataBaseType As DBType = DBType.SQLServer
        ''' <summary>
        ''' Common database type.
        ''' </summary>
        Public Shared ReadOnly Property DataBaseType() As DBType
            Get
                ' Re-read on every access, so a changed setting takes effect at the next call;
                ' ToLower makes the match case-insensitive, e.g. "PgSql" becomes "pgsql" and maps
                ' to DBType.PgSql.
                Select Case ConfigurationManager.AppSettings("DatabaseType").ToLower
                    Case "sqlserver"
                        _DataBaseType = DBType.SQLServer
                    Case "oracle"
                        _DataBaseType = DBType.Oracle
                    Case "mysql"
                        _DataBaseType = DBType.MySql
                    Case "as400"
                        _DataBaseType = DBType.AS400
                    Case "oledb"
                        _DataBaseType = DBType.OleDb
                    Case "pgsql"
                        _DataBaseType = DBType.PgSql
                    Case Else
                        ' Any other text ends here, including names of the later enum members such
                        ' as "sybase".
                        Throw New Exception("The " + ConfigurationManager.AppSettings("DatabaseType") + " database is not supported by this version!")
                End Select
                Return DbSelector._DataBaseType
            End Get
        End Property

        ''' <summary>
        ''' Common parameter head string.
        ''' </summary>
        Public Shared ReadOnly Property ParameterHead() As String
            Get
                ' Switches on the last factory-chosen type, not on the configuration: after
                ' GetDbClass(cs, DBType.Oracle) this returns ":p" even when the setting says
                ' sqlserver.
                Select Case DataBaseType_Changed
                    Case DBType.SQLServer
                        Return "@"
                    Case DBType.Oracle
                        Return ":p"
                    Case DBType.MySql
                        Return "?"
                    Case DBType.AS400
                        Return "?"
                    Case DBType.OleDb
                        ' OleDb and every type after PgSql get an empty prefix.
                        Return ""
                    Case DBType.PgSql
                        Return "@"
                    Case Else
                        Return ""
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Get the database class object.
        ''' </summary>
        ''' <returns>BaseDataProvider</returns>
        Public Shared Function GetDbClass() As BaseDataProvider
            Dim objTempDb As BaseDataProvider = Nothing
            ' Remote ignores the database type and uses the web provider, built here without a
            ' connection string.
            If ServiceType = iServiceType.Remote Then
                objTempDb = New iWebProvider
            Else
                ' Recording the type keeps ParameterHead in step with the provider returned;
                ' DataBaseType is read again on the next line, so the setting is parsed twice per
                ' call.
                DataBaseType_Changed = DataBaseType
                Select Case DataBaseType
                    Case DBType.SQLServer
                        objTempDb = New iSqlProvider
                    Case DBType.Oracle
                        objTempDb = New iOracleProvider
                    Case DBType.MySql
                        objTempDb = New iMySqlProvider
                    Case DBType.AS400
                        ' AS400 shares the OleDb provider class.
                        objTempDb = New iOledbProvider
                    Case DBType.OleDb
                        objTempDb = New iOledbProvider
                    Case DBType.PgSql
                        objTempDb = New iPgSqlProvider
                    Case Else
                        Throw New Exception("The " + ConfigurationManager.AppSettings("DatabaseType") + " database is not supported by this version!")
                End Select
            End If

            Return objTempDb
        End Function

        ''' <summary>
        ''' Get the database class object.
        ''' </summary>
        ''' <returns>BaseDataProvider</returns>
        Public Shared Function GetDbClass(ByVal ConnectionString As String) As BaseDataProvider
            ' An empty connect string (a store whose stores.connectstring is empty, or no store row)
            ' takes the database a provider made without one takes: BaseDataProvider.ConnectString.
            If String.IsNullOrEmpty(ConnectionString) Then Return GetDbClass()
            ' A non-empty string still uses the configured type, and it also updates the type
            ' ParameterHead reads.
            Return GetDbClass(ConnectionString, DbSelector.DataBaseType)
        End Function

        ''' <summary>
        ''' Get the database class object.
        ''' </summary>
        ''' <returns>BaseDataProvider</returns>
        Public Shared Function GetDbClass(ByVal ConnectionString As String, ByVal xDataBaseType As DBType) As BaseDataProvider
            Dim objTempDb As BaseDataProvider = Nothing
            If ServiceType = iServiceType.Remote Then
                ' Only this overload forwards the connection string to the web provider.
                objTempDb = New iWebProvider(ConnectionString)
            Else
                ' The caller's type overrides the configuration and becomes the type ParameterHead
                ' reports until the next factory call.
                DataBaseType_Changed = xDataBaseType
                Select Case xDataBaseType
                    Case DBType.SQLServer
                        objTempDb = New iSqlProvider(ConnectionString)
                    Case DBType.Oracle
                        objTempDb = New iOracleProvider(ConnectionString)
                    Case DBType.MySql
                        objTempDb = New iMySqlProvider(ConnectionString)
                    Case DBType.AS400
                        objTempDb = New iOledbProvider(ConnectionString)
                    Case DBType.OleDb
                        objTempDb = New iOledbProvider(ConnectionString)
                    Case DBType.PgSql
                        objTempDb = New iPgSqlProvider(ConnectionString)
                    Case Else
                        ' The message uses the enum name, e.g. "Hive", rather than the setting
                        ' text.
                        Throw New Exception("The " + xDataBaseType.ToString + " database is not supported by this version!")
                End Select
            End If

            Return objTempDb
        End Function


        ''' <summary>
        ''' Get the processing class object.
        ''' </summary>
        ''' <returns>BaseDataProcess</returns>
        Public Shared Function GetDbProcess() As BaseDataProcess
            Dim objTempDb As BaseDataProcess = Nothing
            If ServiceType = iServiceType.Remote Then
                objTempDb = New iWebProcess
            Else
                DataBaseType_Changed = DataBaseType
                Select Case DataBaseType
                    Case DBType.SQLServer
                        objTempDb = New iSqlProcess
                    Case DBType.Oracle
                        objTempDb = New iOracleProcess
                    Case DBType.MySql
                        objTempDb = New iMySqlProcess
                    Case DBType.AS400
                        ' AS400 gets a Db2 processing class here, whereas GetDbClass gives it the
                        ' OleDb provider.
                        objTempDb = New iDb2Process
                    Case DBType.OleDb
                        objTempDb = New iOledbProcess
                    Case DBType.PgSql
                        objTempDb = New iPgSqlProcess
                    Case Else
                        Throw New Exception("The " + ConfigurationManager.AppSettings("DatabaseType") + " database is not supported by this version!")
                End Select
            End If

            Return objTempDb
        End Function

        ''' <summary>
        ''' Get the processing class object.
        ''' </summary>
        ''' <returns>BaseDataProcess</returns>
        Public Shared Function GetDbProcess(ByVal ConnectionString As String) As BaseDataProcess
            ' Unlike GetDbClass(String), an empty string is not redirected to the parameterless
            ' overload; it is passed through with the configured type.
            Return GetDbProcess(ConnectionString, DbSelector.DataBaseType)
        End Function

        ''' <summary>
        ''' Get the processing class object.
        ''' </summary>
        ''' <returns>BaseDataProcess</returns>
        Public Shared Function GetDbProcess(ByVal ConnectionString As String, ByVal xDataBaseType As DBType) As BaseDataProcess
            Dim objTempDb As BaseDataProcess = Nothing
            If ServiceType = iServiceType.Remote Then
                ' The web process is built without the connection string, as in the parameterless
                ' overload.
                objTempDb = New iWebProcess
            Else
                DataBaseType_Changed = xDataBaseType
                Select Case xDataBaseType
                    Case DBType.SQLServer
                        ' SQL Server, Oracle and MySQL processes are built without the connection
                        ' string, so for them the argument has no effect.
                        objTempDb = New iSqlProcess
                    Case DBType.Oracle
                        objTempDb = New iOracleProcess
                    Case DBType.MySql
                        objTempDb = New iMySqlProcess
                    Case DBType.AS400
                        ' CType converts by underlying integer, so DBType.AS400 (3) arrives as the
                        ' System.Data.DbType member with value 3; OleDb and PgSql likewise pass 4
                        ' and 5.
                        objTempDb = New iDb2Process(ConnectionString, CType(xDataBaseType, System.Data.DbType))
                    Case DBType.OleDb
                        objTempDb = New iOledbProcess(ConnectionString, CType(xDataBaseType, System.Data.DbType))
                    Case DBType.PgSql
                        objTempDb = New iPgSqlProcess(ConnectionString, CType(xDataBaseType, System.Data.DbType))
                    Case Else
                        Throw New Exception("The " + xDataBaseType.ToString() + " database is not supported by this version!")
                End Select
            End If

            Return objTempDb
        End Function

    End Class
End Namespace
