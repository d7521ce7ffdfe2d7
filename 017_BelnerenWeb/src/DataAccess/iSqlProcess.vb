' Writes web form data and name/value collections to SQL Server tables. For each table it reads a
' schema-only DataTable that supplies the columns, primary key, identity and read-only flags. Each
' operation walks those schema columns, matches them to page controls or collection keys, converts
' numeric text to Decimal or Int64, and builds an INSERT, UPDATE, DELETE or SELECT with one
' "@column" parameter per value. The page-bound insert and update methods open a transaction and
' call DB_Behavior with "bi"/"ai" or "bu"/"au" around the statement on the same command,
' committing only when every step succeeds. The NV_ methods can run on a caller's command, in
' which case they leave its connection open and only clear its parameters afterwards. Most
' failures are rethrown wrapped in oException.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports System.Web.HttpUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls

Namespace DataAccess
    ''' <summary>
    ''' SqlClient implementation of the BaseDataProcess operations; every method gets its own
    ''' provider from DbSelector.GetDbClass and fetches the schema per call, so the class keeps no
    ''' state between calls.
    ''' </summary>
    Public Class iSqlProcess
        Inherits BaseDataProcess

        Public Overrides Function db_Insert(ByVal FieldValues As Table, ByVal _GID As String) As String

            Dim fieldName, WhereInfo, AutoKey, KeyInfo, WhereInfo_Values As String

            Dim fieldValue As Object

            Dim isAutoIncrement, isPK, isReadOnly As Boolean

            Dim TableName, OperationType As String

            ' The schema is read before the connection opens; the command then joins the new
            ' transaction, so the hooks and the insert commit or roll back together.
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim dtSchema As DataTable
            ' The table name resolved from _GID is used both for the schema lookup and in the SQL
            ' text.
            TableName = ModularService.GetTableName(_GID)
            dtSchema = dp.GetDataTableSchemaOnly(TableName)
            dp.Open()
            Dim tran As SqlClient.SqlTransaction
            tran = dp.GetConnection.BeginTransaction
            Dim dbCommand As IDbCommand = dp.GetCommand
            dbCommand.Transaction = tran

            Try

                ' DB_Behavior runs with "bi" on the transacted command before any insert parameter
                ' is added, so whatever it executes belongs to the same transaction.
                OperationType = "bi"
                DB_Behavior(dbCommand, FieldValues, _GID, OperationType, dtSchema)

                ' Key-column controls are gathered by column name here and handed to SetReadOnly
                ' only after the insert and the "ai" hook have run.
                Dim readonlys As New Hashtable

                For Each colSchema As DataColumn In dtSchema.Columns
                    Dim isPrimaryKey As Boolean = False

                    fieldName = colSchema.ColumnName
                    '判断是否是主键
                    isPrimaryKey = False
                    isReadOnly = colSchema.ReadOnly

                    ' A column counts as a key when its name equals one of the schema's
                    ' primary-key column names.
                    For Each keySchema As DataColumn In dtSchema.PrimaryKey
                        If fieldName = keySchema.ColumnName Then
                            isPrimaryKey = True
                            Exit For
                        End If
                    Next

                    Dim ctlValue As iWebControl = FieldValues.FindControl(fieldName)

                    ' A key column with no control aborts before any SQL runs; the throw is inside
                    ' Try, so the transaction is rolled back and the error is wrapped in
                    ' oException.
                    If isPrimaryKey And ctlValue Is Nothing Then
                        dtSchema.Dispose()
                        dp.Dispose()
                        Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                    End If
                    ' Columns without a control are skipped entirely; only key columns are
                    ' required to have one.
                    If ctlValue Is Nothing = False Then

                        If isPrimaryKey = True Then
                            readonlys(fieldName) = ctlValue
                        End If

                        ' AutoKey remembers the identity column, and a non-empty AutoKey later
                        ' adds the SCOPE_IDENTITY read.
                        isAutoIncrement = colSchema.AutoIncrement

                        If isAutoIncrement = True Then AutoKey = fieldName

                        ' Identity, read-only and blank-valued columns stay out of the column
                        ' list, so their values come from the database.
                        If isAutoIncrement = False And isReadOnly = False And ctlValue.iValue <> "" Then

                            fieldValue = ctlValue.iValue

                            ' Floating and decimal columns receive Decimal and integer columns
                            ' receive Int64, e.g. "12.50" becomes 12.50D and "7" becomes 7L. Other
                            ' types pass the text unchanged. Text that is not numeric makes
                            ' Convert throw, which rolls the transaction back.
                            Select Case colSchema.DataType.ToString
                                Case "System.Decimal", "System.Double", "System.Single" 'numerical

                                    If fieldValue = "" Then
                                        fieldValue = Convert.ToInt32(0)
                                    Else
                                        fieldValue = Convert.ToDecimal(fieldValue)
                                    End If
                                Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"

                                    If fieldValue = "" Then
                                        fieldValue = Convert.ToInt32(0)
                                    Else
                                        fieldValue = Convert.ToInt64(fieldValue)
                                    End If
                            End Select
                            ' The column list and the placeholder list grow in step, e.g. after
                            ' Code then Name they are "Code,Name" and "@Code,@Name".
                            If WhereInfo = "" Then
                                WhereInfo = fieldName
                            Else
                                WhereInfo += "," + fieldName
                            End If

                            If WhereInfo_Values = "" Then
                                WhereInfo_Values = "@" & fieldName
                            Else
                                WhereInfo_Values += ",@" & fieldName
                            End If

                            ' Key values are also written into KeyInfo as literals joined by " and
                            ' ". Numeric and Boolean types are left unquoted, and everything else
                            ' is single-quoted with embedded quotes doubled, e.g. "Code='O''N' and
                            ' Line=3".
                            If isPrimaryKey = True Then

                                If KeyInfo = "" Then
                                    Select Case colSchema.DataType.ToString
                                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean", "System.Decimal", "System.Double", "System.Single"
                                            KeyInfo = fieldName & "=" & fieldValue.ToString
                                        Case Else
                                            KeyInfo = fieldName & "='" & fieldValue.ToString.Replace("'", "''") & "'"
                                    End Select
                                Else
                                    Select Case colSchema.DataType.ToString
                                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean", "System.Decimal", "System.Double", "System.Single"
                                            KeyInfo &= " and " & fieldName & "=" & fieldValue.ToString
                                        Case Else
                                            KeyInfo &= " and " & fieldName & "='" & fieldValue.ToString.Replace("'", "''") & "'"
                                    End Select
                                End If

                            End If

                            ' Each parameter is named after its column so it matches the "@name"
                            ' placeholder in the values list.
                            Dim parametername As String = "@" & fieldName
                            Dim parameter As New SqlClient.SqlParameter(parametername, fieldValue)
                            dbCommand.Parameters.Add(parameter)
                        End If
                    End If
                Next

                dtSchema.Dispose()
                ' ORDER is a reserved SQL word, so a table named order in any letter case is
                ' written as a double-quoted identifier.
                If TableName.ToLower = "order" Then
                    TableName = """order"""
                End If

                Dim sqlStr As String = "insert into " & TableName & "(" & WhereInfo & ") values (" & WhereInfo_Values & ")"
                If Not String.IsNullOrEmpty(AutoKey) Then
                    ' The INSERT returns no result set, so ExecuteScalar reads the first row of
                    ' the SELECT that follows, which is the identity value just generated in this
                    ' scope.
                    sqlStr &= ";select SCOPE_IDENTITY()"
                    dbCommand.CommandText = sqlStr
                    ' SCOPE_IDENTITY comes back as a Decimal boxed in Object; it is written back
                    ' to the identity control when the page has one.
                    Dim _Keyvalue As Object = dbCommand.ExecuteScalar()

                    Dim idcontrol As iWebControl = FieldValues.FindControl(AutoKey)
                    If idcontrol IsNot Nothing Then
                        idcontrol.iValue = _Keyvalue
                    End If

                    ' The generated identity is appended unquoted, e.g. an empty KeyInfo becomes
                    ' "Id=42" and "Code='A'" becomes "Code='A' and Id=42".
                    If KeyInfo = "" Then
                        KeyInfo &= AutoKey & "=" & _Keyvalue
                    Else
                        KeyInfo &= " and " & AutoKey & "=" & _Keyvalue
                    End If
                Else
                    dbCommand.CommandText = sqlStr
                    dbCommand.ExecuteNonQuery()
                End If

                ' The "ai" hook runs after the insert and before commit, on the same command,
                ' which still carries the insert's parameters.
                OperationType = "ai"
                DB_Behavior(dbCommand, FieldValues, _GID, OperationType, dtSchema)

                ' Key controls are locked only after every statement has run, just before the
                ' commit.
                SetReadOnly(readonlys)

                tran.Commit()
            Catch ex As Exception

                ' After Commit or an earlier Rollback, SqlTransaction.Connection is Nothing, so
                ' only a pending transaction is rolled back; the error is then rethrown as
                ' oException.
                If tran.Connection IsNot Nothing Then tran.Rollback()

                Throw New oException(ex)

            Finally
                ' The command, transaction and provider are released on both the success and the
                ' failure path.
                dbCommand.Dispose()
                tran.Dispose()

                dp.Disconnect()
                dp.Dispose()

            End Try

            ' KeyInfo stays Nothing when no key value was inserted and the table has no identity
            ' column.
            Return KeyInfo
        End Function

        Public Overrides Sub db_Update(ByVal FieldValues As Table, ByVal _GID As String)

            Dim fieldName, fieldValue, AutoKey As String
            Dim keyValue As Object
            Dim WhereInfo, Updates_WhereInfo As String

            Dim isAutoIncrement, isPK, isReadOnly As Boolean

            Dim colPks As New Hashtable
            ' The update follows the same setup as insert: schema first, then open, begin the
            ' transaction and attach it to the command.
            Dim dp As BaseDataProvider = DbSelector.GetDbClass()

            Dim TableName, OperationType As String

            TableName = ModularService.GetTableName(_GID)
            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            dp.Open()
            Dim tran As SqlClient.SqlTransaction
            tran = dp.GetConnection.BeginTransaction
            Dim dbCommand As IDbCommand = dp.GetCommand
            dbCommand.Transaction = tran

            Try

                OperationType = "bu"
                DB_Behavior(dbCommand, FieldValues, _GID, OperationType, dtSchema)

                For Each colSchema As DataColumn In dtSchema.Columns
                    Dim isPrimaryKey As Boolean = False

                    fieldName = colSchema.ColumnName
                    '判断是否是主键
                    isPrimaryKey = False
                    isReadOnly = colSchema.ReadOnly

                    For Each keySchema As DataColumn In dtSchema.PrimaryKey
                        If fieldName = keySchema.ColumnName Then
                            isPrimaryKey = True
                            Exit For
                        End If
                    Next

                    Dim ctlValue As iWebControl = FieldValues.FindControl(fieldName)
                    ' Every key column must have a control, because the WHERE clause is built only
                    ' from key controls.
                    If isPrimaryKey And ctlValue Is Nothing Then
                        dtSchema.Dispose()
                        dp.Disconnect()
                        Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                    End If
                    If ctlValue Is Nothing = False Then

                        isAutoIncrement = colSchema.AutoIncrement
                        ' Every control that is found gets a parameter, including identity and
                        ' read-only columns that SET leaves out.
                        keyValue = ctlValue.iValue

                        ' Blank numeric text becomes DBNull when the column allows nulls and 0
                        ' otherwise, e.g. "" on a non-nullable Int32 sends 0. Blank DateTime text
                        ' always becomes DBNull, and non-blank numbers are converted to Decimal or
                        ' Int64.
                        Select Case colSchema.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single" 'numerical

                                If keyValue = "" Then

                                    If colSchema.AllowDBNull = True Then
                                        keyValue = Convert.DBNull
                                    Else
                                        keyValue = Convert.ToInt32(0)
                                    End If
                                Else
                                    keyValue = Convert.ToDecimal(keyValue)
                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"

                                If keyValue = "" Then
                                    If colSchema.AllowDBNull = True Then
                                        keyValue = Convert.DBNull
                                    Else
                                        keyValue = Convert.ToInt32(0)
                                    End If
                                Else
                                    keyValue = Convert.ToInt64(keyValue)
                                End If
                            Case "System.DateTime"
                                If keyValue = "" Then
                                    keyValue = Convert.DBNull
                                End If
                        End Select

                        If isPrimaryKey = False Then

                            If isAutoIncrement = False And isReadOnly = False Then

                                If WhereInfo = "" Then
                                    WhereInfo &= fieldName & "=@" & fieldName
                                Else
                                    WhereInfo &= "," & fieldName & "=@" & fieldName
                                End If

                            End If

                        Else
                            ' Key controls are marked ReadOnly as soon as they are matched, even
                            ' if the update later fails.
                            ctlValue.ReadOnly = True

                            If Updates_WhereInfo = "" Then
                                Updates_WhereInfo &= fieldName & "=@" & fieldName
                            Else
                                Updates_WhereInfo &= " and " & fieldName & "=@" & fieldName
                            End If

                        End If
                        Dim parametername As String = "@" & fieldName

                        Dim parameter As New SqlClient.SqlParameter(parametername, keyValue)
                        dbCommand.Parameters.Add(parameter)
                    End If
                Next

                dtSchema.Dispose()
                If TableName.ToLower = "order" Then
                    TableName = """order"""
                End If

                ' WHERE holds only primary-key columns, so at most one row matches.
                Dim sqlStr As String = "update " & TableName & " set " & WhereInfo & " where " & Updates_WhereInfo

                dbCommand.CommandText = sqlStr
                dbCommand.ExecuteNonQuery()

                OperationType = "au"
                DB_Behavior(dbCommand, FieldValues, _GID, OperationType, dtSchema)

                ' The commit comes after the "au" hook, so a failure in the hook also undoes the
                ' update.
                tran.Commit()
            Catch ex As Exception

                If tran.Connection IsNot Nothing Then tran.Rollback()

                Throw New oException(ex)

            Finally
                tran.Dispose()
                dbCommand.Dispose()
                dp.Disconnect()
                dp.Dispose()
            End Try

        End Sub

        Public Overrides Sub db_Delete(ByVal FieldValues As NameValueCollection, ByVal _GID As String)
            Dim columnName As String
            Dim columnValue As Object

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            Dim TableName, KeyString As String
            TableName = ModularService.GetTableName(_GID)

            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim dbCommand As IDbCommand = dp.GetCommand

            Dim sqlStr As String

            For Each KeyClumnSchema As DataColumn In dtSchema.PrimaryKey
                columnName = KeyClumnSchema.ColumnName

                If KeyString = "" Then
                    KeyString = columnName & "=@" & columnName
                Else
                    KeyString &= " and " & columnName & "=@" & columnName
                End If

                columnValue = FieldValues(columnName)
                Dim parametername As String = "@" & columnName

                Dim parameter As New SqlClient.SqlParameter(parametername, columnValue)
                dbCommand.Parameters.Add(parameter)
            Next
            dtSchema.Dispose()

            sqlStr = "delete from " & TableName & " where " & KeyString

            Try

                dp.ExecuteSQL(sqlStr)

            Catch ex As Exception

                Throw New Exception(ex.Message & ControlChars.NewLine & sqlStr)

            Finally
                dbCommand.Dispose()
                dp.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Inserts one row from the controls of an iPanel, as the Table overload does, but returns
        ''' the user-supplied key values in a NameValueCollection instead of a SQL condition. A
        ''' generated identity is written back to its control but is not added to the result.
        ''' Example: key Code="A1" and Name="x" returns {Code: "A1"}.
        ''' </summary>
        Public Overrides Function db_Insert(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection

            Dim fieldName, fieldValue, WhereInfo, WhereInfo_Values, AutoKey As String
            Dim isAutoIncrement, isReadOnly, isPrimaryKey As Boolean
            Dim TableName As String
            Dim KeyValues As New NameValueCollection
            Dim dp As BaseDataProvider
            Dim dbCommand As IDbCommand
            Dim dtSchema As DataTable
            Dim readonlys As New Hashtable
            Dim ctlValue As iWebControl

            dp = DbSelector.GetDbClass
            TableName = ModularService.GetTableName(_GID)
            dtSchema = dp.GetDataTableSchemaOnly(TableName)
            dp.Open()
            Dim tran As SqlClient.SqlTransaction
            tran = dp.GetConnection.BeginTransaction
            dbCommand = dp.GetCommand
            dbCommand.Transaction = tran

            Try

                ' The "bi" hook runs first on the transacted command.
                DB_Behavior(dbCommand, FieldValues, _GID, "bi", dtSchema)

                For Each colSchema As DataColumn In dtSchema.Columns

                    fieldName = colSchema.ColumnName
                    '判断是否是主键
                    isPrimaryKey = False
                    isReadOnly = colSchema.ReadOnly

                    For Each keySchema As DataColumn In dtSchema.PrimaryKey
                        If fieldName = keySchema.ColumnName Then
                            isPrimaryKey = True
                            Exit For
                        End If
                    Next

                    ctlValue = FieldValues.FindControl(fieldName)
                    ' A missing key control throws inside Try, which rolls back and wraps the
                    ' error.
                    If isPrimaryKey And ctlValue Is Nothing Then
                        dtSchema.Dispose()
                        dp.Disconnect()
                        Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                    End If

                    isAutoIncrement = colSchema.AutoIncrement
                    ' AutoKey is set for an identity column even when the panel has no control for
                    ' it; the identity is still read but has nowhere to be written.
                    If isAutoIncrement = True Then AutoKey = fieldName

                    If ctlValue Is Nothing = False Then

                        If isAutoIncrement = False And isReadOnly = False And ctlValue.iValue <> "" Then

                            fieldValue = ctlValue.iValue

                            ' fieldValue is declared String here, so the Decimal or Int64
                            ' conversion only normalises the text, e.g. "007" becomes "7", and the
                            ' parameter is still sent as a string. Non-numeric text still throws.
                            Select Case colSchema.DataType.ToString
                                Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                    If fieldValue = "" Then
                                        fieldValue = Convert.ToInt32(0)
                                    Else
                                        fieldValue = Convert.ToDecimal(fieldValue)
                                    End If
                                Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    If fieldValue = "" Then
                                        fieldValue = Convert.ToInt32(0)
                                    Else
                                        fieldValue = Convert.ToInt64(fieldValue)
                                    End If
                            End Select

                            If WhereInfo = "" Then
                                WhereInfo = fieldName
                            Else
                                WhereInfo += "," + fieldName
                            End If

                            If WhereInfo_Values = "" Then
                                WhereInfo_Values = "@" & fieldName
                            Else
                                WhereInfo_Values += ",@" & fieldName
                            End If

                            ' Only keys the user supplies are returned and locked; identity keys
                            ' are handled through AutoKey instead.
                            If isPrimaryKey = True And isAutoIncrement = False Then
                                KeyValues.Add(fieldName, fieldValue)
                                readonlys(fieldName) = ctlValue
                            End If

                            Dim parametername As String = "@" & fieldName
                            Dim parameter As New SqlClient.SqlParameter(parametername, CObj(fieldValue))
                            dbCommand.Parameters.Add(parameter)
                        End If
                    End If
                Next

                dtSchema.Dispose()
                If TableName.ToLower = "order" Then
                    TableName = """order"""
                End If

                Dim sqlStr As String = "insert into " & TableName & "(" & WhereInfo & ") values (" & WhereInfo_Values & ")"
                ' With an identity column, the new value is read through SCOPE_IDENTITY in the
                ' same batch and pushed into its control.
                If AutoKey <> "" Then
                    sqlStr &= ";select SCOPE_IDENTITY()"
                    dbCommand.CommandText = sqlStr
                    Dim _Keyvalue As Object = dbCommand.ExecuteScalar()

                    ctlValue = FieldValues.FindControl(AutoKey)
                    If ctlValue IsNot Nothing Then
                        ctlValue.iValue = _Keyvalue
                    End If
                Else
                    dbCommand.CommandText = sqlStr
                    dbCommand.ExecuteNonQuery()
                End If

                ' The "ai" hook runs after the insert and before commit.
                DB_Behavior(dbCommand, FieldValues, _GID, "ai", dtSchema)

                SetReadOnly(readonlys)

                ' Commit comes last, so any failure above leaves neither the row nor the hook
                ' changes in place.
                tran.Commit()
            Catch ex As Exception

                If tran.Connection IsNot Nothing Then tran.Rollback()

                Throw New oException(ex)

            Finally
                tran.Dispose()
                dbCommand.Dispose()
                dp.Disconnect()
                dp.Dispose()
            End Try

            Return KeyValues
        End Function

        Public Overrides Function db_Update(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection

            Dim fieldName As String
            Dim keyValue As Object
            Dim isAutoIncrement, isReadOnly, isPrimaryKey As Boolean
            Dim TableName As String
            Dim WhereInfo, Updates_WhereInfo As String
            Dim KeyValues As New NameValueCollection

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            TableName = ModularService.GetTableName(_GID)
            Dim dbCommand As IDbCommand
            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            dp.Open()
            Dim tran As SqlClient.SqlTransaction
            tran = dp.GetConnection.BeginTransaction
            dbCommand = dp.GetCommand
            dbCommand.Transaction = tran

            Try

                DB_Behavior(dbCommand, FieldValues, _GID, "bu", dtSchema)

                For Each colSchema As DataColumn In dtSchema.Columns

                    fieldName = colSchema.ColumnName
                    '判断是否是主键
                    isPrimaryKey = False
                    isReadOnly = colSchema.ReadOnly

                    For Each keySchema As DataColumn In dtSchema.PrimaryKey
                        If fieldName = keySchema.ColumnName Then
                            isPrimaryKey = True
                            Exit For
                        End If
                    Next

                    Dim ctlValue As iWebControl = FieldValues.FindControl(fieldName)
                    If isPrimaryKey And ctlValue Is Nothing Then
                        dtSchema.Dispose()
                        dp.Disconnect()
                        Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                    End If
                    If ctlValue Is Nothing = False Then

                        isAutoIncrement = colSchema.AutoIncrement
                        keyValue = ctlValue.iValue

                        ' Blank numeric text becomes DBNull on nullable columns and 0 otherwise,
                        ' and blank DateTime text becomes DBNull, the same conversion the Table
                        ' overload uses.
                        Select Case colSchema.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                If keyValue = "" Then
                                    If colSchema.AllowDBNull = True Then
                                        keyValue = Convert.DBNull
                                    Else
                                        keyValue = Convert.ToInt32(0)
                                    End If
                                Else
                                    keyValue = Convert.ToDecimal(keyValue)
                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If keyValue = "" Then
                                    If colSchema.AllowDBNull = True Then
                                        keyValue = Convert.DBNull
                                    Else
                                        keyValue = Convert.ToInt32(0)
                                    End If
                                Else
                                    keyValue = Convert.ToInt64(keyValue)
                                End If
                            Case "System.DateTime"
                                If keyValue = "" Then
                                    keyValue = Convert.DBNull
                                End If
                        End Select

                        If isPrimaryKey = False Then

                            If isAutoIncrement = False And isReadOnly = False Then

                                If WhereInfo = "" Then
                                    WhereInfo = fieldName & "=@" & fieldName
                                Else
                                    WhereInfo &= "," & fieldName & "=@" & fieldName
                                End If

                            End If

                        Else

                            If Updates_WhereInfo = "" Then
                                Updates_WhereInfo = fieldName & "=@" & fieldName
                            Else
                                Updates_WhereInfo &= " and " & fieldName & "=@" & fieldName
                            End If

                            ' CStr turns the converted key back into text, e.g. Int64 5 becomes
                            ' "5"; the control is then locked.
                            KeyValues.Add(fieldName, CStr(keyValue))
                            ctlValue.ReadOnly = True

                        End If

                        Dim parameter As New SqlClient.SqlParameter("@" & fieldName, keyValue)
                        dbCommand.Parameters.Add(parameter)
                    End If
                Next

                dtSchema.Dispose()
                If TableName.ToLower = "order" Then
                    TableName = """order"""
                End If

                Dim sqlStr As String = "update " & TableName & " set " & WhereInfo & " where " & Updates_WhereInfo

                dbCommand.CommandText = sqlStr
                dbCommand.ExecuteNonQuery()

                ' The "au" hook runs on the same command before the commit.
                DB_Behavior(dbCommand, FieldValues, _GID, "au", dtSchema)

                tran.Commit()
            Catch ex As Exception

                If tran.Connection IsNot Nothing Then tran.Rollback()

                Throw New oException(ex)

            Finally
                tran.Dispose()
                dbCommand.Dispose()
                dp.Disconnect()
                dp.Dispose()
            End Try

            Return KeyValues
        End Function

        ''' <summary>
        ''' Loads one row by primary key into the panel's controls and returns two collections.
        ''' Index 0 holds the URL-decoded key values used in WHERE, and index 1 maps each column
        ''' that has a control to the text written into it. Every primary-key column is looked up in
        ''' _KeyValues. The SELECT reads all columns, but only the first row is used. If no row
        ''' matches, the controls keep their values and index 1 is empty.
        ''' </summary>
        Public Overrides Function db_Query(ByVal FieldValues As iPanel _
        , ByVal _GID As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As Specialized.NameValueCollection()

            Dim columnName, columnValue As String
            Dim KeyValues As New System.Collections.Specialized.NameValueCollection
            Dim FieldKeyValues As New System.Collections.Specialized.NameValueCollection
            Dim ctl As iWebControl
            Dim WhereInfo As String

            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TableName As String
            TableName = ModularService.GetTableName(_GID)
            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim dbCommand As IDbCommand = dp.GetCommand
            Dim readonlys As New ArrayList
            For Each colSchema As DataColumn In dtSchema.Columns
                Dim isPrimaryKey As Boolean

                columnName = colSchema.ColumnName
                isPrimaryKey = False

                For Each keySchema As DataColumn In dtSchema.PrimaryKey
                    If columnName = keySchema.ColumnName Then
                        isPrimaryKey = True
                        Exit For
                    End If
                Next

                If isPrimaryKey = True Then
                    ' Key values arrive URL-encoded, e.g. "A%20B" and "A+B" both decode to "A B";
                    ' a key missing from _KeyValues decodes to Nothing.
                    columnValue = UrlDecode(_KeyValues(columnName))
                    If WhereInfo = "" Then
                        WhereInfo &= columnName & "=@" & columnName
                    Else
                        WhereInfo &= " and " & columnName & "=@" & columnName
                    End If

                    Dim parametername As String = "@" & columnName
                    Dim parameter As New SqlClient.SqlParameter(parametername, CObj(columnValue))
                    dbCommand.Parameters.Add(parameter)

                    KeyValues.Add(columnName, columnValue)
                    ' Key column names are remembered so their controls can be made read-only
                    ' after they are filled.
                    readonlys.Add(columnName)

                End If
            Next
            dtSchema.Dispose()
            If TableName.ToLower = "order" Then
                TableName = """order"""
            End If

            Dim sqlStr As String = "select * from " & TableName & " where " & WhereInfo
            Dim dr As IDataReader = Nothing
            Try

                dr = dp.GetDataReader(sqlStr)

                ' Read is called once, so any further rows are ignored.
                If dr.Read Then
                    For i As Integer = 0 To dr.FieldCount - 1
                        columnName = dr.GetName(i)

                        ctl = FieldValues.FindControl(columnName)

                        If ctl Is Nothing = False Then
                            If IsDBNull(dr(i)) = False Then
                                ' Booleans become "1" or "0", binary columns become an empty
                                ' string, Guids become their standard text form, and other types
                                ' take VB's implicit string conversion.
                                Select Case dr.GetFieldType(i).ToString
                                    Case "System.Boolean"
                                        If dr.GetValue(i) = True Then
                                            columnValue = "1"
                                        ElseIf dr.GetValue(i) = False Then
                                            columnValue = "0"
                                        End If
                                    Case "System.Byte[]"
                                        columnValue = ""
                                    Case "System.DateTime"
                                        ' "/" in the pattern stands for the date separator, which
                                        ' is set to "/" here, so the output is year/month/day with
                                        ' slashes under any culture; the time part is dropped.
                                        Dim slashFormat As New Globalization.DateTimeFormatInfo
                                        slashFormat.DateSeparator = "/"
                                        Dim mydate As DateTime = dr.GetDateTime(i)
                                        columnValue = mydate.ToString("yyyy/MM/dd", slashFormat)
                                    Case "System.Guid"
                                        Dim gui As System.Guid
                                        gui = dr.GetGuid(i)
                                        columnValue = gui.ToString
                                    Case Else

                                        columnValue = dr.GetValue(i)

                                End Select
                                ctl.iValue = columnValue
                                FieldKeyValues.Add(columnName, columnValue)
                            Else
                                ' A DBNull column empties its control and adds an empty entry, so
                                ' index 1 still lists the column.
                                ctl.iValue = ""
                                FieldKeyValues.Add(columnName, "")
                            End If

                            If readonlys.Contains(columnName) = True Then
                                ctl.ReadOnly = True
                            End If
                        End If

                    Next

                End If

                ' The upper bound of 2 gives three slots; slots 0 and 1 are filled and slot 2
                ' stays Nothing.
                Dim _KeyValuesArray(2) As System.Collections.Specialized.NameValueCollection
                _KeyValuesArray(0) = New System.Collections.Specialized.NameValueCollection
                _KeyValuesArray(0) = KeyValues
                _KeyValuesArray(1) = New System.Collections.Specialized.NameValueCollection
                _KeyValuesArray(1) = FieldKeyValues

                Return _KeyValuesArray

            Catch ex As Exception

                Throw New oException(ex)

            Finally

                ' The reader is closed before the provider is disposed, on success and on failure.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
                dbCommand.Dispose()
                dp.Dispose()
            End Try

        End Function

        Public Overrides Sub db_Delete(ByVal FieldValues As iPanel, ByVal _GID As String)
            Dim TableName, columnname, columnvalue, KeyString, sqlstr As String
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            TableName = ModularService.GetTableName(_GID)
            Dim dtSchema As DataTable
            Dim dbCommand As IDbCommand
            dtSchema = dp.GetDataTableSchemaOnly(TableName)
            dbCommand = dp.GetCommand
            sqlstr = ""
            KeyString = ""
            columnname = ""

            For Each itm As DataColumn In dtSchema.PrimaryKey
                columnname = itm.ColumnName

                Dim ctl As iWebControl = FieldValues.FindControl(columnname)
                If ctl Is Nothing Then
                    Throw New Exception(columnname & " is primary key ,but can't be found in page.Please check  whether " & columnname & " is added at page.")
                End If

                If KeyString = "" Then
                    KeyString = columnname & "=@" & columnname
                Else
                    KeyString &= " and " & columnname & "=@" & columnname
                End If

                columnvalue = ctl.iValue
                Dim parametername As String = "@" & columnname

                Dim parameter As New SqlClient.SqlParameter(parametername, CObj(columnvalue))
                dbCommand.Parameters.Add(parameter)
            Next

            dtSchema.Dispose()

            Try
                sqlstr = "delete from " & TableName & " where " & KeyString

                dp.ExecuteSQL(sqlstr)

            Catch ex As Exception

                Throw New oException(ex)

            Finally
                dbCommand.Dispose()
                dp.Dispose()
            End Try

        End Sub

        ''' <summary>
        ''' Runs DB_Behavior with "bi", then the plain NV_Insert, then "ai", all with the caller's
        ''' command, which may be Nothing. With a transacted command the hooks and the insert share
        ''' that transaction; if the insert throws, the "ai" hook does not run.
        ''' </summary>
        Public Overrides Function NV_Insert( _
        ByVal FieldsAndValues As NameValueCollection _
        , ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

            DB_Behavior(dbCommand, FieldsAndValues, _GID, "bi")
            Dim result As Boolean = NV_Insert(FieldsAndValues, TableName, dbCommand)
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "ai")
            Return result

        End Function

        Public Overrides Function NV_Insert( _
            ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String _
            , Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            ' Without a caller command, a new one bound to the provider's connection is created
            ' and owned by this call; otherwise the caller's command, connection and any
            ' transaction are used as they are.
            Dim dbCommand As System.Data.IDbCommand = _dbCommand
            If dbCommand Is Nothing Then
                dbCommand = dp.GetCommand
                dbCommand.Connection = dp.GetConnection
            End If

            Dim isfieldIn, isPrimarykey As Boolean
            isfieldIn = False
            isPrimarykey = False
            Dim fieldsString, valuesString, AutoKey, sqlstr As String
            fieldsString = ""
            valuesString = ""
            AutoKey = ""
            For Each dtColumn As DataColumn In dtSchema.Columns
                isfieldIn = False
                isPrimarykey = False

                Dim fieldValue As Object
                Dim ctlReadOnly, ctlIsAutoKey As Boolean
                ctlReadOnly = dtColumn.ReadOnly
                ctlIsAutoKey = dtColumn.AutoIncrement
                If ctlIsAutoKey = True Then
                    AutoKey = dtColumn.ColumnName
                End If
                For Each item As String In FieldsAndValues.AllKeys
                    ' LCase on both sides makes "QTY", "qty" and "Qty" all match a Qty column.
                    If LCase(item) = LCase(dtColumn.ColumnName) Then
                        isfieldIn = True
                        Exit For
                    End If
                Next

                If isfieldIn = True And ctlReadOnly = False And ctlIsAutoKey = False Then
                    ' The lookup uses the schema's spelling of the name; a default
                    ' NameValueCollection ignores case, so it finds the key matched above.
                    fieldValue = FieldsAndValues.Item(dtColumn.ColumnName)
                    If fieldValue <> "" Then
                        For Each itm As DataColumn In dtSchema.PrimaryKey
                            If itm.ColumnName.ToUpper = dtColumn.ColumnName.ToUpper Then
                                isPrimarykey = True
                                Exit For
                            End If
                        Next

                        If fieldsString = "" Then
                            fieldsString &= dtColumn.ColumnName
                        Else
                            fieldsString &= "," & dtColumn.ColumnName
                        End If

                        If valuesString = "" Then
                            valuesString &= "@" & dtColumn.ColumnName
                        Else
                            valuesString &= ",@" & dtColumn.ColumnName
                        End If
                        ' Numeric text is converted to Decimal or Int64, e.g. "3" becomes 3L; text
                        ' that is not numeric makes Convert throw before any SQL runs.
                        Select Case dtColumn.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                If fieldValue = "" Then

                                    fieldValue = Convert.ToInt32(0)
                                Else
                                    fieldValue = Convert.ToDecimal(fieldValue)

                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If fieldValue = "" Then

                                    fieldValue = Convert.ToInt32(0)

                                Else
                                    fieldValue = Convert.ToInt64(fieldValue)

                                End If
                        End Select
                        Dim parametername As String = "@" & dtColumn.ColumnName

                        Dim parameter As New SqlClient.SqlParameter(parametername, fieldValue)
                        dbCommand.Parameters.Add(parameter)
                    End If
                End If

            Next

            dtSchema.Dispose()

            If TableName.ToLower = "order" Then
                TableName = """order"""
            End If
            sqlstr = "insert into " & TableName & "(" & fieldsString & ") values (" & valuesString & ")"
            ' Only a closed connection is opened here; a caller's open connection is left as it
            ' is.
            If dbCommand.Connection.State = ConnectionState.Closed Then
                dbCommand.Connection.Open()
            End If

            Try
                dbCommand.CommandText = sqlstr
                dbCommand.ExecuteNonQuery()

            Catch ex As Exception
                Throw New oException(ex)

            Finally

                ' An owned command is disposed and the provider disconnected; a borrowed command
                ' keeps its connection and only loses its parameters, so the caller can run the
                ' next statement on it.
                If _dbCommand Is Nothing Then
                    dbCommand.Dispose()
                    dp.Disconnect()
                    FieldsAndValues = Nothing
                Else
                    dbCommand.Parameters.Clear()
                End If
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Wraps the plain NV_Update between the "bu" and "au" hooks on the caller's command, which
        ''' may be Nothing; if the update throws, "au" is skipped.
        ''' </summary>
        Public Overrides Function NV_Update( _
        ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection _
        , ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "bu")
            Dim result As Boolean = NV_Update(FieldsAndValues, TableName, dbCommand)
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "au")
            Return result
        End Function

        Public Overrides Function NV_Update( _
        ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection _
        , ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim dbCommand As IDbCommand = _dbCommand
            If dbCommand Is Nothing Then
                dbCommand = dp.GetCommand
                dbCommand.Connection = dp.GetConnection
            End If

            Dim isfieldIn, isPrimarykey As Boolean
            isfieldIn = False
            isPrimarykey = False
            Dim fieldsString, valuesString, whereInfo, AutoKey, sqlstr As String
            fieldsString = ""
            valuesString = ""
            AutoKey = ""
            whereInfo = ""
            For Each dtColumn As DataColumn In dtSchema.Columns
                isfieldIn = False
                isPrimarykey = False

                Dim fieldValue As Object
                Dim ctlReadOnly, ctlIsAutoKey As Boolean
                ctlReadOnly = dtColumn.ReadOnly
                ctlIsAutoKey = dtColumn.AutoIncrement
                If ctlIsAutoKey = True Then
                    AutoKey = dtColumn.ColumnName
                End If
                For Each item As String In FieldsAndValues.AllKeys
                    If LCase(item) = LCase(dtColumn.ColumnName) Then
                        isfieldIn = True
                        Exit For
                    End If
                Next

                If isfieldIn = True Then
                    For Each itm As DataColumn In dtSchema.PrimaryKey
                        If itm.ColumnName.ToUpper = dtColumn.ColumnName.ToUpper Then
                            isPrimarykey = True
                            Exit For
                        End If
                    Next
                    ' Key columns pass this test even when read-only or identity, because WHERE
                    ' needs them.
                    If isPrimarykey = True Or (ctlReadOnly = False And ctlIsAutoKey = False) Then
                        If isPrimarykey = True Then

                            If whereInfo = "" Then
                                whereInfo &= dtColumn.ColumnName & "=@" & dtColumn.ColumnName
                            Else
                                whereInfo &= " and " & dtColumn.ColumnName & "=@" & dtColumn.ColumnName
                            End If
                        Else
                            If ctlReadOnly = False And ctlIsAutoKey = False Then
                                If fieldsString = "" Then
                                    fieldsString &= dtColumn.ColumnName & "=@" & dtColumn.ColumnName
                                Else
                                    fieldsString &= "," & dtColumn.ColumnName & "=@" & dtColumn.ColumnName
                                End If
                            End If

                        End If

                        ' Key and SET values go through the same conversion: blank numeric text
                        ' becomes DBNull on nullable columns and 0 otherwise, e.g. Id "5" on an
                        ' Int32 key becomes Int64 5.
                        fieldValue = FieldsAndValues.Item(dtColumn.ColumnName)
                        Select Case dtColumn.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                If fieldValue = "" Then
                                    If dtColumn.AllowDBNull = True Then
                                        fieldValue = Convert.DBNull
                                    Else
                                        fieldValue = Convert.ToInt32(0)
                                    End If
                                Else
                                    fieldValue = Convert.ToDecimal(fieldValue)
                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If fieldValue = "" Then

                                    If dtColumn.AllowDBNull = True Then
                                        fieldValue = Convert.DBNull
                                    Else
                                        fieldValue = Convert.ToInt32(0)
                                    End If
                                Else
                                    fieldValue = Convert.ToInt64(fieldValue)

                                End If
                        End Select
                        Dim parametername As String = "@" & dtColumn.ColumnName

                        Dim parameter As New SqlClient.SqlParameter(parametername, fieldValue)
                        dbCommand.Parameters.Add(parameter)
                    End If
                End If

            Next

            dtSchema.Dispose()

            If TableName.ToLower = "order" Then
                TableName = """order"""
            End If
            sqlstr = "update " & TableName & " set " & fieldsString & " where " & whereInfo
            If dbCommand.Connection.State = ConnectionState.Closed Then
                dbCommand.Connection.Open()
            End If

            Try
                ' Skipping execution when nothing is to be SET avoids sending "update T set  where
                ' ...".
                If Not Trim(fieldsString) = "" Then
                    dbCommand.CommandText = sqlstr
                    dbCommand.ExecuteNonQuery()
                End If

            Catch ex As Exception
                Throw New oException(ex)

            Finally
                If _dbCommand Is Nothing Then
                    dbCommand.Dispose()
                    dp.Disconnect()
                    FieldsAndValues = Nothing
                Else
                    dbCommand.Parameters.Clear()
                End If
            End Try

            Return True

        End Function

        Public Overrides Function NV_Update( _
        ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, _
        ByVal TableName As String, _
        ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, _
        Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()

            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim dbCommand As IDbCommand = _dbCommand
            If dbCommand Is Nothing Then
                dbCommand = dp.GetCommand
                dbCommand.Connection = dp.GetConnection
            End If

            Dim isfieldIn, isPrimarykey As Boolean
            isfieldIn = False
            isPrimarykey = False
            Dim fieldsString, valuesString, whereInfo, AutoKey, sqlstr As String
            fieldsString = ""
            valuesString = ""
            AutoKey = ""
            whereInfo = ""

            '循环以where条件参数构造条件字符串
            For Each whKey As String In WhereKeysAndValues.AllKeys
                ' Where keys that are not schema columns are ignored; a matching key keeps its own
                ' spelling in the SQL and the parameter name.
                If dtSchema.Columns.IndexOf(whKey) > -1 Then
                    If whereInfo <> "" Then
                        whereInfo &= " and "
                    End If

                    Dim whValue As Object
                    whereInfo &= whKey & "=@wh_" & whKey
                    whValue = WhereKeysAndValues.Item(whKey)
                    Dim whparameter As New SqlParameter("@wh_" & whKey, whValue)
                    dbCommand.Parameters.Add(whparameter)

                End If
            Next
            '循环构造SetString
            For Each dtColumn As DataColumn In dtSchema.Columns
                isfieldIn = False
                isPrimarykey = False 'Set表栏位是否是主键

                Dim fieldValue As Object
                Dim ctlReadOnly, ctlIsAutoKey As Boolean
                ctlReadOnly = dtColumn.ReadOnly
                ctlIsAutoKey = dtColumn.AutoIncrement

                If ctlIsAutoKey = True Then
                    AutoKey = dtColumn.ColumnName
                End If

                '循环判断Set参数中是否包含有某栏位
                For Each item As String In FieldsAndValues.AllKeys
                    If LCase(item) = LCase(dtColumn.ColumnName) Then
                        isfieldIn = True
                        Exit For
                    End If
                Next
                ' Unlike the key-based overload, writable primary-key columns can appear in SET
                ' here, because the rows are found through the separate where collection.
                If isfieldIn = True And ctlReadOnly = False And ctlIsAutoKey = False Then
                    fieldValue = FieldsAndValues.Item(dtColumn.ColumnName)

                    If fieldsString = "" Then
                        fieldsString &= dtColumn.ColumnName & "=@" & dtColumn.ColumnName
                    Else
                        fieldsString &= "," & dtColumn.ColumnName & "=@" & dtColumn.ColumnName
                    End If

                    ' Blank numeric text becomes DBNull or 0 depending on AllowDBNull, and blank
                    ' DateTime text becomes DBNull, so clearing a date clears the column.
                    Select Case dtColumn.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single" 'numerical
                            If fieldValue = "" Then
                                If dtColumn.AllowDBNull = True Then
                                    fieldValue = Convert.DBNull
                                Else
                                    fieldValue = Convert.ToInt32(0)
                                End If
                            Else
                                fieldValue = Convert.ToDecimal(fieldValue)
                            End If
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If fieldValue = "" Then

                                If dtColumn.AllowDBNull = True Then
                                    fieldValue = Convert.DBNull
                                Else
                                    fieldValue = Convert.ToInt32(0)
                                End If
                            Else
                                fieldValue = Convert.ToInt64(fieldValue)

                            End If
                        Case "System.DateTime"
                            If fieldValue = "" Then
                                fieldValue = Convert.DBNull
                            End If
                    End Select
                    Dim parameter As New SqlParameter("@" & dtColumn.ColumnName, fieldValue)
                    dbCommand.Parameters.Add(parameter)

                End If

            Next

            dtSchema.Dispose()

            If TableName.ToLower = "order" Then
                TableName = """order"""
            End If
            sqlstr = "update " & TableName & " set " & fieldsString & " where " & whereInfo
            If dbCommand.Connection.State = ConnectionState.Closed Then
                dbCommand.Connection.Open()
            End If

            Try
                ' With nothing to SET, no statement runs and True is still returned.
                If Not Trim(fieldsString) = "" Then
                    dbCommand.CommandText = sqlstr
                    dbCommand.ExecuteNonQuery()
                End If

            Catch ex As Exception
                Throw New oException(ex)

            Finally
                If _dbCommand Is Nothing Then
                    dbCommand.Dispose()
                    dp.Disconnect()
                    FieldsAndValues = Nothing
                Else
                    dbCommand.Parameters.Clear()
                End If
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Wraps the plain NV_Delete between the "bd" and "ad" hooks on the caller's command; the
        ''' "ad" hook runs even when the inner call returns False without deleting.
        ''' </summary>
        Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection _
            , ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "bd")
            Dim result As Boolean = NV_Delete(WhereKeysAndValues, TableName, dbCommand)
            DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "ad")
            Return result
        End Function

        Public Overrides Function NV_Delete( _
            ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection _
            , ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()

            Dim dtSchema As DataTable = dp.GetDataTableSchemaOnly(TableName)

            Dim dbCommand As System.Data.IDbCommand = _dbCommand
            If dbCommand Is Nothing Then
                dbCommand = dp.GetCommand
                dbCommand.Connection = dp.GetConnection

            End If

            Dim whereInfo, sqlstr As String
            Dim fieldValue As Object
            whereInfo = ""
            sqlstr = ""
            For Each whkey As String In WhereKeysAndValues.AllKeys
                For Each dtcolumn As DataColumn In dtSchema.PrimaryKey
                    If LCase(whkey) = LCase(dtcolumn.ColumnName) Then
                        If whereInfo <> "" Then
                            whereInfo &= " and "
                        End If
                        whereInfo &= whkey & "=@" & whkey
                        ' The value is read under the schema's spelling of the key; blank numeric
                        ' keys become 0 and blank DateTime keys become DBNull.
                        fieldValue = WhereKeysAndValues.Item(dtcolumn.ColumnName)
                        Select Case dtcolumn.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                If fieldValue = "" Then

                                    fieldValue = Convert.ToInt32(0)

                                Else
                                    fieldValue = Convert.ToDecimal(fieldValue)

                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If fieldValue = "" Then

                                    fieldValue = Convert.ToInt32(0)

                                Else
                                    fieldValue = Convert.ToInt64(fieldValue)

                                End If
                            Case "System.DateTime"

                                If fieldValue = "" Then
                                    fieldValue = Convert.DBNull
                                End If
                        End Select

                        Dim parameter As New SqlClient.SqlParameter("@" & dtcolumn.ColumnName, fieldValue)
                        dbCommand.Parameters.Add(parameter)
                    End If
                Next

            Next
            dtSchema.Dispose()

            If Not whereInfo = "" Then

                If TableName.ToLower = "order" Then
                    TableName = """order"""
                End If
                sqlstr = "delete from " & TableName & " Where " & whereInfo
                If dbCommand.Connection.State = ConnectionState.Closed Then
                    dbCommand.Connection.Open()
                End If

                Try

                    dbCommand.CommandText = sqlstr
                    dbCommand.ExecuteNonQuery()

                Catch ex As Exception

                    Throw New oException(ex)
                Finally
                    ' The provider created in this call is disconnected on both paths, while a
                    ' borrowed command only has its parameters cleared.
                    If _dbCommand Is Nothing Then
                        dbCommand.Dispose()
                    Else
                        dbCommand.Parameters.Clear()
                    End If
                    dp.Disconnect()
                End Try
                Return True
            Else
                ' The no-key path releases resources the same way before returning False.
                If _dbCommand Is Nothing Then
                    dbCommand.Dispose()
                    WhereKeysAndValues = Nothing
                    dp.Disconnect()
                Else
                    dbCommand.Parameters.Clear()
                End If
                Return False
            End If
        End Function

        ''' <summary>
        ''' Writes every row of a DataTable to the database table named by _TableName, or by the
        ''' DataTable's own TableName when that argument is blank. Any existing row with the same
        ''' key is replaced. Each row runs one batch of a keyed DELETE followed by an INSERT. All
        ''' rows share one transaction that is committed after the last row, so one failure rolls
        ''' back every row. Only columns present in both the schema and the data table take part,
        ''' and the result is always an empty string.
        ''' </summary>
        Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, Optional ByVal _TableName As String = "") As String
            Dim fieldName, TableName As String
            Dim fieldValue As Object

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            Dim dbCommand As IDbCommand
            Dim dtSchema As DataTable
            Dim dataTable1 As New DataTable
            ' The method works on a copy, so the caller's table and its row states are left
            ' untouched.
            dataTable1 = FieldValues.Copy()

            Dim dtSchema1 As DataTable
            Dim sqlStr, insertString, notKeyString, KeyString, whereInfo As String
            Dim column As DataColumn
            Dim isPrimarykey, isHas, IsFieldReadonly, isFieldAutoIncrement As Boolean
            Dim KeyValueRow As DataRow
            Dim dataColumn2, dataColumn3 As DataColumn
            Dim parameter As SqlParameter
            Dim parameter1 As SqlParameter
            Dim tran As SqlTransaction
            If _TableName = "" Then
                TableName = dataTable1.TableName
            Else
                TableName = _TableName
            End If

            dtSchema1 = New DataTable
            dtSchema = dp.GetDataTableSchemaOnly(TableName)
            dtSchema1 = dtSchema.Copy()

            ' Schema columns that the data lacks are dropped from the copy dtSchema1, which then
            ' drives both statements.
            For Each column In dtSchema.Columns
                If dataTable1.Columns.IndexOf(column.ColumnName) < 0 Then dtSchema1.Columns.Remove(column.ColumnName)
            Next

            dataTable1.AcceptChanges()
            dtSchema1.AcceptChanges()

            dtSchema.Dispose()

            dbCommand = dp.GetCommand()
            dp.GetConnection.Open()
            dbCommand.Connection = dp.GetConnection
            ' The transaction begins before the first row and is attached to the single command
            ' that every row reuses.
            tran = dp.GetConnection.BeginTransaction
            dbCommand.Transaction = tran
            Try
                For Each KeyValueRow In dataTable1.Rows
                    sqlStr = ""

                    ' Parameters are cleared for each row because the command is reused.
                    dbCommand.Parameters.Clear()
                    insertString = ""
                    notKeyString = ""
                    KeyString = " Where "
                    isHas = False
                    IsFieldReadonly = False
                    isFieldAutoIncrement = False
                    For Each dataColumn2 In dtSchema1.Columns
                        isHas = False
                        IsFieldReadonly = False
                        isFieldAutoIncrement = False
                        fieldName = dataColumn2.ColumnName
                        IsFieldReadonly = dataColumn2.ReadOnly
                        isFieldAutoIncrement = dataColumn2.AutoIncrement
                        If isFieldAutoIncrement = True Then sqlStr = fieldName

                        ' Each key column appends "name=@name and " to KeyString, e.g. " Where
                        ' Id=@Id and Line=@Line and ".
                        For Each dataColumn3 In dtSchema1.PrimaryKey
                            If fieldName.ToLower = dataColumn3.ColumnName.ToLower Then
                                isHas = True
                                KeyString = KeyString & fieldName & "=@" & fieldName & " and "
                                Exit For
                            End If
                        Next
                        ' Writable, non-identity columns with a value that is neither DBNull nor
                        ' blank go into the INSERT. Non-numeric text on numeric columns becomes 0,
                        ' e.g. "abc" becomes 0 and "12.5" becomes 12.5D on a Decimal column.
                        If IsFieldReadonly = False And isFieldAutoIncrement = False Then
                            fieldValue = KeyValueRow(fieldName)
                            If Not IsDBNull(fieldValue) AndAlso fieldValue.ToString <> "" Then
                                If insertString = "" Then
                                    insertString = fieldName
                                Else
                                    insertString = insertString & "," & fieldName
                                End If
                                If notKeyString = "" Then
                                    notKeyString = "@" & fieldName
                                Else
                                    notKeyString = notKeyString & ",@" & fieldName
                                End If
                                Select Case dataColumn2.DataType.ToString
                                    Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                        If Not IsNumeric(fieldValue) Then
                                            fieldValue = Convert.ToInt32(0)
                                        Else
                                            fieldValue = Convert.ToDecimal(fieldValue)

                                        End If
                                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                        If Not IsNumeric(fieldValue) Then
                                            fieldValue = Convert.ToInt32(0)
                                        Else
                                            fieldValue = Convert.ToInt64(fieldValue)

                                        End If
                                End Select
                                parameter1 = New SqlParameter("@" & fieldName, fieldValue)
                                dbCommand.Parameters.Add(parameter1)
                            End If
                        ElseIf isHas = True Then
                            fieldValue = KeyValueRow(fieldName)
                            parameter = New SqlParameter("@" & fieldName, fieldValue)
                            dbCommand.Parameters.Add(parameter)
                        End If
                    Next

                    ' Left with Len minus 4 removes the trailing "and ", so " Where Id=@Id and "
                    ' gives "Delete From T Where Id=@Id ;". Without a key the DELETE is omitted
                    ' and the row is only inserted.
                    If KeyString <> " Where " Then
                        KeyString = Left(KeyString, Len(KeyString) - 4)
                        KeyString = "Delete From " & TableName & KeyString & ";"
                    Else
                        KeyString = ""
                    End If

                    whereInfo = "insert into " & TableName & "(" & insertString & ") values (" & notKeyString & ")"

                    Try
                        ' The delete and the insert share one command text and one parameter set,
                        ' so each row runs as a single batch.
                        dbCommand.CommandText = KeyString + whereInfo
                        dbCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        Throw New oException(ex)
                    End Try
                Next

                tran.Commit()
            Catch ex As Exception
                ' Any failing row rolls back all earlier rows in this call before the error
                ' propagates.
                tran.Rollback()
                Throw ex
            Finally
                dbCommand.Dispose()
                dataTable1.Dispose()
                dtSchema1.Dispose()
                dp.Disconnect()
            End Try

            Return ""

        End Function

        ''' <summary>
        ''' Runs the same per-row delete-then-insert as the other overload, but on the caller's
        ''' command when one is given. It starts no transaction, so atomicity depends on any
        ''' transaction already attached to that command. Errors are rethrown as a plain Exception
        ''' carrying only the message, and a borrowed command keeps its connection and only has its
        ''' parameters cleared.
        ''' </summary>
        Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, ByVal _dbCommand As System.Data.IDbCommand, Optional ByVal _TableName As String = "") As String

            Dim fieldName, TableName As String
            Dim fieldValue As Object

            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            Dim dbCommand As IDbCommand
            Dim dtSchema As DataTable
            Dim dataTable1 As New DataTable
            dataTable1 = FieldValues.Copy()

            Dim dtSchema1 As DataTable
            Dim sqlStr, insertString, notKeyString, KeyString, whereInfo As String
            Dim column As DataColumn
            Dim isPrimarykey, isHas, IsFieldReadonly, isFieldAutoIncrement As Boolean
            Dim KeyValueRow As DataRow
            Dim dataColumn2, dataColumn3 As DataColumn
            Dim parameter As SqlParameter
            Dim parameter1 As SqlParameter

            If _TableName = "" Then
                TableName = dataTable1.TableName
            Else
                TableName = _TableName
            End If

            dtSchema1 = New DataTable
            dtSchema = dp.GetDataTableSchemaOnly(TableName)
            dtSchema1 = dtSchema.Copy()

            For Each column In dtSchema.Columns
                If dataTable1.Columns.IndexOf(column.ColumnName) < 0 Then dtSchema1.Columns.Remove(column.ColumnName)
            Next

            dataTable1.AcceptChanges()
            dtSchema1.AcceptChanges()

            dtSchema.Dispose()

            dbCommand = _dbCommand
            If dbCommand Is Nothing Then
                dbCommand = dp.GetCommand()
                dbCommand.Connection = dp.GetConnection
            End If
            ' A closed connection is opened here; an open caller connection and its transaction
            ' are used unchanged.
            If dbCommand.Connection.State = ConnectionState.Closed Then
                dbCommand.Connection.Open()
            End If

            Try
                For Each KeyValueRow In dataTable1.Rows

                    sqlStr = ""

                    dbCommand.Parameters.Clear()
                    insertString = ""
                    notKeyString = ""
                    KeyString = " Where "
                    isHas = False
                    IsFieldReadonly = False
                    isFieldAutoIncrement = False
                    ' Column handling matches the transacted overload: writable non-blank values
                    ' feed the INSERT, and key columns feed the DELETE condition.
                    For Each dataColumn2 In dtSchema1.Columns
                        isHas = False
                        IsFieldReadonly = False
                        isFieldAutoIncrement = False
                        fieldName = dataColumn2.ColumnName
                        IsFieldReadonly = dataColumn2.ReadOnly
                        isFieldAutoIncrement = dataColumn2.AutoIncrement
                        If isFieldAutoIncrement = True Then sqlStr = fieldName

                        For Each dataColumn3 In dtSchema1.PrimaryKey
                            If fieldName.ToLower = dataColumn3.ColumnName.ToLower Then
                                isHas = True
                                KeyString = KeyString & fieldName & "=@" & fieldName & " and "
                                Exit For
                            End If
                        Next
                        If IsFieldReadonly = False And isFieldAutoIncrement = False Then
                            fieldValue = KeyValueRow(fieldName)
                            If Not IsDBNull(fieldValue) AndAlso fieldValue.ToString <> "" Then
                                If insertString = "" Then
                                    insertString = fieldName
                                Else
                                    insertString = insertString & "," & fieldName
                                End If
                                If notKeyString = "" Then
                                    notKeyString = "@" & fieldName
                                Else
                                    notKeyString = notKeyString & ",@" & fieldName
                                End If
                                Select Case dataColumn2.DataType.ToString
                                    Case "System.Decimal", "System.Double", "System.Single" 'numerical
                                        If Not IsNumeric(fieldValue) Then
                                            fieldValue = Convert.ToInt32(0)
                                        Else
                                            fieldValue = Convert.ToDecimal(fieldValue)

                                        End If
                                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                        If Not IsNumeric(fieldValue) Then
                                            fieldValue = Convert.ToInt32(0)
                                        Else
                                            fieldValue = Convert.ToInt64(fieldValue)

                                        End If
                                End Select
                                parameter1 = New SqlParameter("@" & fieldName, fieldValue)
                                dbCommand.Parameters.Add(parameter1)
                            End If
                        ElseIf isHas = True Then
                            fieldValue = KeyValueRow(fieldName)
                            parameter = New SqlParameter("@" & fieldName, fieldValue)
                            dbCommand.Parameters.Add(parameter)
                        End If
                    Next

                    ' The trailing "and " is trimmed in the same way to form "Delete From T Where
                    ' ... ;", or the DELETE is dropped when there is no key.
                    If KeyString <> " Where " Then
                        KeyString = Left(KeyString, Len(KeyString) - 4)
                        KeyString = "Delete From " & TableName & KeyString & ";"
                    Else
                        KeyString = ""
                    End If

                    whereInfo = "insert into " & TableName & "(" & insertString & ") values (" & notKeyString & ")"

                    Try
                        dbCommand.CommandText = KeyString + whereInfo
                        dbCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        Throw New oException(ex)
                    End Try
                Next

            Catch ex As Exception

                Throw New Exception(ex.Message)
            Finally
                ' An owned command is disposed while a borrowed one only loses its parameters, and
                ' the provider's connection is closed in both cases.
                If _dbCommand Is Nothing Then
                    dbCommand.Dispose()
                Else
                    dbCommand.Parameters.Clear()
                End If
                dataTable1.Dispose()
                dtSchema1.Dispose()
                dp.Disconnect()
            End Try

            Return ""

        End Function

    End Class
End Namespace
