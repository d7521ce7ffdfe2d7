' Turns values held in page controls, name/value collections and DataTables into parameterized
' Oracle insert, update, delete and select statements against one table at a time. Each method
' reads the table's schema with GetDataTableSchemaOnly, walks its columns and primary key, and
' binds values as parameters named ":p" plus the column name. Empty values get defaults chosen
' from the column's data type and nullability, and read-only or generated columns are kept out of
' what is written. Page-based methods resolve the table from _GID through ModularService and push
' generated keys or read values back into the controls. The NV_ and DB_SaveDataTable methods
' either create and dispose their own command or reuse a caller's command, clearing only its
' parameters, and the _GID overloads wrap the NV_ calls between two DB_Behavior calls.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Data.OracleClient
Imports System.Globalization
Imports System.Web
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI.WebControls

Namespace DataAccess

    ''' <summary>
    ''' Oracle-specific data process whose public members all override BaseDataProcess; it keeps no
    ''' fields of its own, and each call takes a fresh provider from DbSelector.GetDbClass and
    ''' releases it before returning.
    ''' </summary>
    Public Class iOracleProcess
        Inherits Belneren.Web.DataAccess.BaseDataProcess

        ''' <summary>
        ''' Renders a key value as SQL literal text for the key condition that db_Insert returns.
        ''' When isNumber is True, a value that parses as a number is re-emitted in invariant form,
        ''' so "1,234.50" becomes 1234.50. Text that doesn't parse, and any value with isNumber
        ''' False, is wrapped in single quotes with embedded quotes doubled, so O'Neil becomes
        ''' 'O''Neil'.
        ''' </summary>
        Private Shared Function KeyLiteral(ByVal value As Object, ByVal isNumber As Boolean) As String
            Dim text As String = CStr(value)
            If isNumber Then
                Dim d As Decimal
                ' NumberStyles.Number accepts surrounding blanks, a leading or trailing sign, one
                ' decimal point and thousands separators; Decimal keeps the scale it parsed, so
                ' "7.00" comes back as "7.00", not "7".
                If Decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then
                    Return d.ToString(CultureInfo.InvariantCulture)
                End If
            End If
            Return "'" & text.Replace("'", "''") & "'"
        End Function

#Region "Insert and Return RowKey Value"
        ''' <summary>
        ''' Inserts one row from the controls in FieldValues into the table mapped to _GID, and
        ''' returns a WHERE-style condition that identifies the new row, such as "ID=7 and
        ''' CODE='A'". Each schema column is matched to a control of the same name, and columns
        ''' without a control are left to the database. Primary-key controls are collected so they
        ''' can be passed to SetReadOnly once the insert has succeeded.
        ''' </summary>
        Public Overrides Function db_Insert(ByVal FieldValues As Table, ByVal _GID As String) As String
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TN As String = ModularService.GetTableName(_GID)
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TN)
            Dim cmd As OracleCommand = CType(da.GetCommand(), OracleCommand)
            Dim Sql As String
            Dim tmpSql As String
            Dim TS_SQL As String = ""
            Dim KeyCondition As String
            Dim fieldName As String
            Dim IsPK As Boolean
            Dim AutoIncrementField As String
            Dim isAutoIncrement As Boolean
            Dim IsReadOnly As Boolean
            Dim ControlVal As Object
            Dim tmpControlVal As Object
            Dim FTypeA As String
            Dim FReceiver As iWebControl
            Dim pKeysCtl As New Hashtable

            For Each col As DataColumn In dt.Columns
                fieldName = col.ColumnName
                IsPK = False
                IsReadOnly = col.ReadOnly
                ' A column counts as a key only on an exact, case-sensitive name match with one of
                ' the schema's primary-key columns; with a composite key, several columns are
                ' marked.
                For Each _pk As DataColumn In dt.PrimaryKey
                    If fieldName = _pk.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                ' FindControl returns Nothing when no control has the column's name, and the CType
                ' then also yields Nothing; only primary-key columns treat that as an error.
                FReceiver = CType(FieldValues.FindControl(fieldName), iWebControl)

                ' Raised before the Try, so this message reaches the caller neither logged nor
                ' wrapped, after the schema table and the provider have been disposed.
                If IsPK And FReceiver Is Nothing Then
                    dt.Dispose()
                    da.Dispose()
                    Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                End If

                If Not (FReceiver Is Nothing) Then
                    ' Every primary-key column that has a control is recorded here, whether or not
                    ' it later receives a value and whether or not it is generated.
                    If IsPK Then pKeysCtl(fieldName) = FReceiver

                    ' A failed lookup is swallowed and the field is treated as an ordinary one, so
                    ' a missing definition never stops the insert.
                    Try
                        FTypeA = ModularService.GetFieldTypeA(_GID, fieldName)
                    Catch ex As Exception
                        FTypeA = ""
                    End Try

                    ' For an "idy" field the value is not taken from the page. It becomes the text
                    ' GetDefineDF returns followed by .NEXTVAL, which Oracle evaluates inside the
                    ' VALUES list, and the field counts as auto-increment for the rest of this
                    ' pass.
                    If FTypeA = "idy" Then
                        ControlVal = ModularService.GetDefineDF(_GID, fieldName) & ".NEXTVAL"
                        isAutoIncrement = True
                    Else
                        isAutoIncrement = False
                    End If

                    ' Only the last such field in column order is remembered; its generated value
                    ' is the one read back after the insert.
                    If isAutoIncrement Then AutoIncrementField = fieldName

                    ' A control with an empty value contributes nothing, unless it is the
                    ' generated field handled in the Else branch below, so the column falls back
                    ' to its database default or to null.
                    If Not (FReceiver.iValue = "") Then
                        If FTypeA <> "idy" Then ControlVal = FReceiver.iValue

                        ' When the value is empty or missing, numeric column types get 0 and all
                        ' other types a single space.
                        If ControlVal Is Nothing Or ControlVal = "" Then
                            Select Case col.DataType.ToString
                                Case "System.Decimal", "System.Double", _
                                "System.Single", "System.Byte", "System.Int16", _
                                "System.Int32", "System.Int64"
                                    ControlVal = 0
                                Case Else
                                    ControlVal = " "
                            End Select
                        End If

                        ' Writable, non-generated columns go into the column list with a bound
                        ' placeholder. Generated columns are written into the VALUES list as the
                        ' sequence expression itself. Read-only columns are left out of the
                        ' statement text.
                        If Not (isAutoIncrement) And Not (IsReadOnly) Then
                            If TS_SQL = "" Then
                                TS_SQL = fieldName
                            Else
                                TS_SQL = TS_SQL & "," & fieldName
                            End If

                            If tmpSql = "" Then
                                If FTypeA = "idy" Then
                                    tmpSql = CType(ControlVal, String)
                                Else
                                    tmpSql = ":p" & fieldName
                                End If
                            Else
                                If FTypeA = "idy" Then
                                    tmpSql = tmpSql & "," & ControlVal
                                Else
                                    tmpSql = tmpSql & ",:p" & fieldName
                                End If
                            End If
                        ElseIf isAutoIncrement And Not (IsReadOnly) Then
                            If TS_SQL = "" Then
                                TS_SQL = fieldName
                            Else
                                TS_SQL = TS_SQL & "," & fieldName
                            End If

                            If tmpSql = "" Then
                                tmpSql = CType(ControlVal, String)
                            Else
                                tmpSql = tmpSql & "," & ControlVal
                            End If
                        End If


                        ' The returned key condition is built from literal values, not parameters,
                        ' through KeyLiteral, using its numeric form for the listed column types.
                        ' For keys ID (Int32, "7") and CODE (String, "A'B") the result is "ID=7
                        ' and CODE='A''B'". A generated key is appended only after its value has
                        ' been read back.
                        If (IsPK) And Not (isAutoIncrement) Then
                            If KeyCondition = "" Then
                                tmpControlVal = col.DataType.ToString

                                Select Case tmpControlVal
                                    Case "System.Decimal", "System.Double", _
                                    "System.Single", "System.Byte", "System.Int16", _
                                    "System.Int32", "System.Int64"
                                        KeyCondition = fieldName & "=" & KeyLiteral(ControlVal, True)
                                    Case Else
                                        KeyCondition = fieldName & "=" & KeyLiteral(ControlVal, False)
                                End Select

                            Else
                                tmpControlVal = col.DataType.ToString
                                Select Case tmpControlVal
                                    Case "System.Decimal", "System.Double", _
                                    "System.Single", "System.Byte", "System.Int16", _
                                    "System.Int32", "System.Int64"
                                        KeyCondition = KeyCondition & " and " & fieldName & "=" & KeyLiteral(ControlVal, True)
                                    Case Else
                                        KeyCondition = KeyCondition & " and " & fieldName & "=" & KeyLiteral(ControlVal, False)
                                End Select
                            End If

                        End If

                        ' A parameter is created for every non-generated column that had a value,
                        ' named to match the ":p" placeholder built above.
                        If FTypeA <> "idy" Then
                            Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                            cmd.Parameters.Add(PVal)
                        End If
                    Else

                        If (isAutoIncrement And Not (IsReadOnly)) Then
                            If TS_SQL = "" Then
                                TS_SQL = fieldName
                            Else
                                TS_SQL = TS_SQL & "," & fieldName
                            End If

                            If tmpSql = "" Then
                                tmpSql = CType(ControlVal, String)
                            Else
                                tmpSql = tmpSql & "," & ControlVal
                            End If
                        End If
                    End If
                End If
            Next

            dt.Dispose()

            ' For a table T with a writable NAME column and a generated ID column, this yields
            ' "insert into T(NAME,ID) values (:pNAME,X.NEXTVAL)", where X is the text GetDefineDF
            ' returned for ID.
            Sql = "insert into " & TN & "(" & TS_SQL & ") values (" & tmpSql & ")"
            Try
                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()
                ' In Oracle, CURRVAL gives the value that the most recent NEXTVAL of that sequence
                ' produced in the same session. Selecting it from the table with rownum=1 returns
                ' a row only when the table holds at least one; otherwise rdr.Read is False and
                ' nothing is written back.
                If Not AutoIncrementField = "" Then
                    Dim rdr As OracleDataReader
                    Sql = "Select " & ModularService.GetDefineDF(_GID, AutoIncrementField) & ".CURRVAL as aa from " & TN & " Where rownum=1"
                    rdr = da.GetDataReader(Sql)

                    If rdr.Read Then
                        ' The generated value is written back into its control so the page shows
                        ' the new key. It is also appended to the key condition without quotes,
                        ' e.g. "CODE='A' and ID=42".
                        FReceiver = CType(FieldValues.FindControl(AutoIncrementField), iWebControl)
                        FReceiver.iValue = rdr.GetValue(0)
                        If KeyCondition = "" Then
                            KeyCondition = KeyCondition & AutoIncrementField & "=" & rdr.GetValue(0)
                        Else
                            KeyCondition = KeyCondition & " and " & AutoIncrementField & "=" & rdr.GetValue(0)
                        End If
                    End If
                    rdr.Close()
                End If

                ' Reached only when the insert and the read-back both succeeded, so key controls
                ' stay editable after a failed insert.
                SetReadOnly(pKeysCtl)
            Catch ox As OracleException
                ' Oracle error 1 (unique constraint violated) reaches the user as the RecordExists
                ' message and 1401 as the Oracle message, with the Oracle exception kept as the
                ' inner exception.
                If ox.Code = 1 Then
                    Throw New Exception(iMessage.GetString("RecordExists"), ox)
                ElseIf ox.Code = 1401 Then
                    Throw New Exception(ox.Message, ox)

                Else
                    ' Any other Oracle error is rethrown as it is.
                    Throw ox
                End If

            Catch ex As Exception
                ' Catch blocks of one Try are alternatives, so exceptions raised inside the
                ' OracleException handler above are not caught here; only non-Oracle errors are
                ' logged before being rethrown.
                Call iMessage.ErrMsgLog(ex.Message)
                Throw ex
            Finally
                ' Runs on every path through the Try, including the rethrows, so the command and
                ' the provider are released once the statement has run or failed.
                cmd.Dispose()
                da.Dispose()
            End Try

            ' Empty when no key column received a value and no generated value was read back.
            Return KeyCondition
        End Function
#End Region
#Region " Use Update Command and Refresh Page"

        ''' <summary>
        ''' Updates the row identified by the primary-key controls in FieldValues with the values of
        ''' the other controls. Key columns become WHERE terms, and non-key columns that are
        ''' writable and not auto-increment become SET terms, all bound as ":p" parameters. Key
        ''' controls are made read-only, and every failure, including a missing key control, leaves
        ''' as an oException.
        ''' </summary>
        Public Overrides Sub db_Update(ByVal FieldValues As Table, ByVal _GID As String)

            Dim pKeysCtl As New Hashtable
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TN As String = ModularService.GetTableName(_GID)
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TN)
            Dim cmd As OracleCommand = CType(da.GetCommand(), OracleCommand)
            Dim Sql As String
            Dim tmpSql As String
            Dim UD_SQL As String = ""
            Dim tmpUD_SQL As String = ""
            Dim fieldName As String
            Dim IsPK As Boolean
            Dim isAutoIncrement As Boolean
            Dim ControlVal As Object
            Dim tmpControlVal As String
            Dim bln_DBNUll As Boolean
            Dim FReceiver As iWebControl

            Try
                For Each col As DataColumn In dt.Columns
                    fieldName = col.ColumnName
                    IsPK = False
                    isAutoIncrement = col.ReadOnly
                    For Each _pk As DataColumn In dt.PrimaryKey
                        If fieldName = _pk.ColumnName Then
                            IsPK = True
                            Exit For
                        End If
                    Next

                    FReceiver = CType(FieldValues.FindControl(fieldName), iWebControl)

                    ' Raised inside the Try, so the Catch below wraps it in oException like any
                    ' database error.
                    If IsPK And FReceiver Is Nothing Then
                        dt.Dispose()
                        da.Disconnect()
                        Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                    End If


                    If Not (FReceiver Is Nothing) Then

                        isAutoIncrement = col.AutoIncrement

                        ControlVal = FReceiver.iValue

                        ' Empty values are mapped by type: numbers become DBNull when the column
                        ' allows nulls and 0 otherwise, dates become DBNull, and every other type
                        ' becomes a single space. For a nullable Int32 QTY column left blank the
                        ' parameter is DBNull; for a non-nullable one it is 0.
                        If ControlVal Is Nothing Or ControlVal = "" Then

                            tmpControlVal = col.DataType.ToString()

                            Select Case tmpControlVal
                                Case "System.Decimal", "System.Double", _
                                "System.Single", "System.Byte", "System.Int16", _
                                "System.Int32", "System.Int64"
                                    bln_DBNUll = col.AllowDBNull
                                    If bln_DBNUll Then
                                        ControlVal = DBNull.Value
                                    Else
                                        ControlVal = 0
                                    End If

                                Case "System.DateTime"
                                    ' In Visual Basic a value of Nothing also compares equal to
                                    ' "", so both a missing and an empty value reach DBNull.
                                    If ControlVal = "" Then
                                        ControlVal = DBNull.Value
                                    End If
                                Case Else
                                    ControlVal = " "
                            End Select

                        End If

                        ' Key columns are never updated, only matched. Their WHERE terms are
                        ' joined with " and ", so a composite key must match on every part.
                        If Not (IsPK) Then
                            If Not (isAutoIncrement) And Not (col.ReadOnly) Then
                                If UD_SQL = "" Then
                                    UD_SQL = fieldName & "=:p" & fieldName
                                Else
                                    UD_SQL = UD_SQL & "," & fieldName & "=:p" & fieldName
                                End If
                            End If
                        Else
                            If tmpUD_SQL = "" Then
                                tmpUD_SQL = fieldName & "=:p" & fieldName
                            Else
                                tmpUD_SQL = tmpUD_SQL & " and " & fieldName & "=:p" & fieldName
                            End If

                            ' The key control is locked while the statement is still being
                            ' assembled, so it stays read-only even if the update then fails.
                            FReceiver.ReadOnly = True
                        End If

                        ' One parameter per matched column, keys included, sharing the ":p" name
                        ' used in SET or WHERE.
                        Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                        cmd.Parameters.Add(PVal)

                    End If
                Next


                dt.Dispose()

                ' For key ID and fields NAME and QTY this reads "update T set
                ' NAME=:pNAME,QTY=:pQTY where ID=:pID".
                Sql = "update " & TN & " set " & UD_SQL & " where " & tmpUD_SQL

                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                Throw New oException(ex)
            Finally

                cmd.Dispose()
                da.Dispose()

            End Try

        End Sub

#End Region
#Region "Delete"
        ''' <summary>
        ''' Deletes the row whose primary-key values are given in the collection, keyed by column
        ''' name. A key that is missing or empty in the collection is bound as 0 for numeric types
        ''' and as a single space otherwise, so it matches only rows that really hold those values.
        ''' Parameters are built before the Try, so only failures of the statement itself are
        ''' wrapped in oException.
        ''' </summary>
        Public Overrides Sub db_Delete(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _GID As String)
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TN As String = ModularService.GetTableName(_GID)
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TN)
            Dim cmd As OracleCommand = CType(da.GetCommand(), OracleCommand)
            Dim Sql As String
            Dim tmpSql As String
            Dim TS_SQL As String = ""
            Dim fieldName As String
            Dim ControlVal As Object
            Dim tmpControlVal As String

            For Each _pk As DataColumn In dt.PrimaryKey
                fieldName = _pk.ColumnName

                If tmpSql = "" Then
                    tmpSql = fieldName & "=:p" & fieldName
                Else
                    tmpSql = tmpSql & " and " & fieldName & "=:p" & fieldName
                End If

                ' NameValueCollection returns Nothing for an absent key, and the test below treats
                ' that the same as an empty string.
                ControlVal = FieldValues.Item(fieldName)

                If ControlVal Is Nothing Or ControlVal = "" Then

                    tmpControlVal = _pk.DataType.ToString()

                    Select Case tmpControlVal
                        Case "System.Decimal", "System.Double", _
                        "System.Single", "System.Byte", "System.Int16", _
                        "System.Int32", "System.Int64"
                            ControlVal = 0
                        Case Else
                            ControlVal = " "
                    End Select
                End If

                Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                cmd.Parameters.Add(PVal)
            Next

            dt.Dispose()

            Try

                ' For a two-column key this reads, e.g., "delete from T where ID=:pID and
                ' LINE=:pLINE".
                Sql = "delete from " & TN & " where " & tmpSql
                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw New oException(ex)

            Finally
                cmd.Dispose()
                da.Dispose()
            End Try


        End Sub

#End Region

#Region "Query And Insert Values to JumpTeams"
        ''' <summary>
        ''' Page-panel insert that works like the Table overload but returns the key as a
        ''' collection. Each non-generated primary key with a value is added under its column name,
        ''' and the generated value read back after the insert is added under its field name. Only
        ''' those non-generated key controls are passed to SetReadOnly, and every failure inside the
        ''' Try is wrapped in oException, with no special handling of Oracle error codes.
        ''' </summary>
        Public Overrides Function db_Insert(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TableName As String = ModularService.GetTableName(_GID)
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TableName)
            Dim cmd As IDbCommand = CType(da.GetCommand(), OracleCommand)
            Dim Sql As String
            Dim tmpSql As String
            Dim TS_SQL As String = ""
            Dim fieldName As String
            Dim IsPK As Boolean
            Dim AutoIncrementField As String
            Dim isAutoIncrement As Boolean
            Dim IsReadOnly As Boolean
            Dim ControlVal As Object
            Dim FTypeA As String
            Dim tmpReadDict As New Collections.Specialized.NameValueCollection
            Dim FReceiver As iWebControl
            Dim pKeysCtl As New Hashtable

            For Each col As DataColumn In dt.Columns
                fieldName = col.ColumnName

                IsPK = False
                IsReadOnly = col.ReadOnly
                For Each _pk As DataColumn In dt.PrimaryKey
                    If fieldName = _pk.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                FReceiver = CType(FieldValues.FindControl(fieldName), iWebControl)

                If IsPK And FReceiver Is Nothing Then
                    dt.Dispose()
                    da.Disconnect()
                    Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                End If

                If Not (FReceiver Is Nothing) Then

                    Try
                        FTypeA = ModularService.GetFieldTypeA(_GID, fieldName)
                    Catch ex As Exception
                        FTypeA = ""
                    End Try

                    isAutoIncrement = col.AutoIncrement

                    If FTypeA = "idy" Then
                        ControlVal = ModularService.GetDefineDF(_GID, fieldName) & ".NEXTVAL"
                        isAutoIncrement = True
                    Else
                        isAutoIncrement = False
                    End If

                    If isAutoIncrement Then AutoIncrementField = fieldName

                    ' An empty control skips the column, except for the generated field, which the
                    ' Else branch still inserts with its sequence expression.
                    If Not (FReceiver.iValue = "") Then
                        If FTypeA <> "idy" Then ControlVal = FReceiver.iValue

                        If ControlVal Is Nothing Or ControlVal = "" Then
                            Select Case col.DataType.ToString
                                Case "System.Decimal", "System.Double", _
                                "System.Single", "System.Byte", "System.Int16", _
                                "System.Int32", "System.Int64"
                                    ControlVal = 0
                                Case Else
                                    ControlVal = " "
                            End Select
                        End If

                        If Not (isAutoIncrement) And Not (IsReadOnly) Then
                            If TS_SQL = "" Then
                                TS_SQL = fieldName
                            Else
                                TS_SQL = TS_SQL & "," & fieldName
                            End If

                            If tmpSql = "" Then
                                tmpSql = ":p" & fieldName
                            Else
                                tmpSql = tmpSql & ",:p" & fieldName
                            End If
                        ElseIf isAutoIncrement And Not (IsReadOnly) Then
                            If TS_SQL = "" Then
                                TS_SQL = fieldName
                            Else
                                TS_SQL = TS_SQL & "," & fieldName
                            End If

                            If tmpSql = "" Then
                                tmpSql = CType(ControlVal, String)
                            Else
                                tmpSql = tmpSql & "," & ControlVal
                            End If
                        End If


                        ' The recorded values are the ones actually bound, after the empty-value
                        ' defaults above.
                        If (IsPK) And Not (isAutoIncrement) Then
                            tmpReadDict.Add(fieldName, CType(ControlVal, String))
                            pKeysCtl(fieldName) = FReceiver
                        End If

                        If FTypeA <> "idy" Then
                            Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                            cmd.Parameters.Add(PVal)
                        End If

                    Else

                        If (isAutoIncrement And Not (IsReadOnly)) Then
                            If TS_SQL = "" Then
                                TS_SQL = fieldName
                            Else
                                TS_SQL = TS_SQL & "," & fieldName
                            End If

                            If tmpSql = "" Then
                                tmpSql = CType(ControlVal, String)
                            Else
                                tmpSql = tmpSql & "," & ControlVal
                            End If

                        End If
                    End If
                End If
            Next

            dt.Dispose()

            Sql = "insert into " & TableName & "(" & TS_SQL & ") values (" & tmpSql & ")"

            Try
                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()

                If Not AutoIncrementField = "" Then
                    Dim rdr As OracleDataReader
                    ' Same read-back as in the Table overload: CURRVAL of the field's sequence,
                    ' selected against the table with rownum=1.
                    Sql = "Select " & ModularService.GetDefineDF(_GID, AutoIncrementField) & ".CURRVAL as aa from " & TableName & " Where rownum=1"
                    rdr = da.GetDataReader(Sql)
                    If rdr.Read Then
                        FReceiver = CType(FieldValues.FindControl(AutoIncrementField), iWebControl)
                        FReceiver.iValue = rdr.GetValue(0)
                        ' Added after the non-generated keys, so the returned collection holds the
                        ' key parts in column order, followed by the generated value.
                        tmpReadDict.Add(AutoIncrementField, rdr.GetValue(0))

                    End If
                    rdr.Close()
                End If

                SetReadOnly(pKeysCtl)

            Catch ex As Exception
                Throw New oException(ex)
            Finally
                cmd.Dispose()
                da.Dispose()
            End Try


            Return tmpReadDict
        End Function

#End Region

#Region "Update"
        ''' <summary>
        ''' Use Update Command and Refresh Page
        ''' </summary>
        ''' <param name="FieldValues"></param>
        ''' <param name="_GID"></param>
        ''' <remarks></remarks>
        Public Overrides Function db_Update(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection
            ' Updates like the Table overload and also returns the key values used in the WHERE
            ' clause, taken after the empty-value defaults, so callers can locate the row again.
            Dim tmpReadDict As New Collections.Specialized.NameValueCollection
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TableName As String = ModularService.GetTableName(_GID)
            Dim cmd As OracleCommand = CType(da.GetCommand(), OracleCommand)
            Dim Sql As String
            Dim tmpSql As String
            Dim UD_SQL As String = ""
            Dim tmpUD_SQL As String = ""
            Dim fieldName As String
            Dim IsPK As Boolean
            Dim isAutoIncrement As Boolean
            Dim ControlVal As Object
            Dim tmpControlVal As String
            Dim bln_DBNUll As Boolean
            Dim FReceiver As iWebControl

            ' Read outside the Try, so a failed schema lookup is not wrapped in oException.
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TableName)

            Try
                For Each col As DataColumn In dt.Columns
                    fieldName = col.ColumnName
                    IsPK = False
                    isAutoIncrement = col.ReadOnly
                    For Each _pk As DataColumn In dt.PrimaryKey
                        If fieldName = _pk.ColumnName Then
                            IsPK = True
                            Exit For
                        End If
                    Next

                    FReceiver = CType(FieldValues.FindControl(fieldName), iWebControl)

                    If IsPK And FReceiver Is Nothing Then
                        dt.Dispose()
                        da.Disconnect()
                        Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                    End If


                    If Not (FReceiver Is Nothing) Then

                        isAutoIncrement = col.AutoIncrement

                        ControlVal = FReceiver.iValue

                        If ControlVal Is Nothing Or ControlVal = "" Then

                            tmpControlVal = col.DataType.ToString()

                            Select Case tmpControlVal
                                Case "System.Decimal", "System.Double", _
                                "System.Single", "System.Byte", "System.Int16", _
                                "System.Int32", "System.Int64"
                                    bln_DBNUll = col.AllowDBNull
                                    If bln_DBNUll Then
                                        ControlVal = DBNull.Value
                                    Else
                                        ControlVal = 0
                                    End If

                                Case "System.DateTime"
                                    If ControlVal = "" Then
                                        ControlVal = DBNull.Value
                                    End If
                                Case Else
                                    ControlVal = " "
                            End Select
                        End If

                        If Not (IsPK) Then
                            If Not (isAutoIncrement) And Not (col.ReadOnly) Then
                                If UD_SQL = "" Then
                                    UD_SQL = fieldName & "=:p" & fieldName
                                Else
                                    UD_SQL = UD_SQL & "," & fieldName & "=:p" & fieldName
                                End If
                            End If
                        Else
                            If tmpUD_SQL = "" Then
                                tmpUD_SQL = fieldName & "=:p" & fieldName
                            Else
                                tmpUD_SQL = tmpUD_SQL & " and " & fieldName & "=:p" & fieldName
                            End If
                            ' Each column is visited once, so each key name is added to the
                            ' collection only once.
                            tmpReadDict.Add(fieldName, CType(ControlVal, String))
                            FReceiver.ReadOnly = True
                        End If

                        Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                        cmd.Parameters.Add(PVal)
                    End If
                Next


                dt.Dispose()

                Sql = "update " & TableName & " set " & UD_SQL & " where " & tmpUD_SQL

                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                Throw New oException(ex)

            Finally
                cmd.Dispose()
                da.Dispose()
            End Try

            Return tmpReadDict

        End Function

#End Region

#Region "Query InfoBox"

        ''' <summary>
        ''' Loads one row, found by its primary key, into the panel's controls. Key values come from
        ''' _KeyValues, are URL-decoded, and are bound as ":p" parameters in "Select * from T where
        ''' ...". The result has two elements: element 0 holds the decoded key values, and element 1
        ''' holds every column value copied into a control, with database nulls as empty strings.
        ''' </summary>
        Public Overrides Function db_Query(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As System.Collections.Specialized.NameValueCollection()
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TableName As String = ModularService.GetTableName(_GID)
            Dim cmd As OracleCommand = CType(da.GetCommand(), OracleCommand)

            Dim Sql As String
            Dim tmpSql As String
            Dim fieldName As String
            Dim ControlVal As Object
            Dim FReceiver As iWebControl
            Dim rdr As IDataReader
            Dim IsPK As Boolean
            Dim tmpReadDict As New Collections.Specialized.NameValueCollection
            Dim tmpReadDict1 As New Collections.Specialized.NameValueCollection
            ' Declaring Collection(1) gives two elements, at indexes 0 and 1.
            Dim Collection(1) As NameValueCollection
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TableName)
            Dim arrReadOnly As New ArrayList

            For Each col As DataColumn In dt.Columns
                fieldName = col.ColumnName
                IsPK = False

                For Each _pk As DataColumn In dt.PrimaryKey
                    If fieldName = _pk.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                If IsPK Then
                    ' UrlDecode turns "A%20B" or "A+B" into "A B", so keys passed through a query
                    ' string compare equal to the stored values.
                    ControlVal = HttpUtility.UrlDecode(_KeyValues(fieldName))

                    If tmpSql = "" Then
                        tmpSql = fieldName & "=:p" & fieldName
                    Else
                        tmpSql = tmpSql & " and " & fieldName & "=:p" & fieldName
                    End If

                    Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                    cmd.Parameters.Add(PVal)
                    tmpReadDict.Add(fieldName, CType(ControlVal, String))
                    ' Names of the key columns, used after the read to decide which controls are
                    ' locked.
                    arrReadOnly.Add(fieldName)
                End If
            Next

            dt.Dispose()

            Sql = "Select * from " & TableName & " where " & tmpSql
            Try
                cmd.CommandText = Sql
                rdr = cmd.ExecuteReader()
                ' Only the first matching row is used. With no row, the controls are left as they
                ' were and element 1 of the result stays empty.
                If rdr.Read Then

                    For index As Integer = 0 To rdr.FieldCount - 1
                        fieldName = rdr.GetName(index)
                        FReceiver = CType(FieldValues.FindControl(fieldName), iWebControl)
                        If Not (FReceiver Is Nothing) Then
                            ' Nulls are shown and recorded as empty strings; other values go to
                            ' the control as read and are converted to text for the collection.
                            If Not (IsDBNull(rdr(index))) Then
                                FReceiver.iValue = rdr(index)
                                tmpReadDict1.Add(fieldName, CType(rdr(index), String))
                            Else
                                FReceiver.iValue = ""
                                tmpReadDict1.Add(fieldName, "")
                            End If

                            ' Assigned for every filled control, so non-key controls are made
                            ' editable again and key controls are locked.
                            FReceiver.ReadOnly = arrReadOnly.Contains(fieldName)
                        End If
                    Next
                End If

                ' Both elements are returned whether or not a row was found.
                Collection(0) = New Collections.Specialized.NameValueCollection
                Collection(0) = tmpReadDict
                Collection(1) = New Collections.Specialized.NameValueCollection
                Collection(1) = tmpReadDict1
                Return Collection

            Catch ex As Exception
                Throw New oException(ex)
            Finally
                ' rdr is still Nothing when the command failed before returning a reader, hence
                ' the check.
                If rdr IsNot Nothing Then rdr.Close()
                cmd.Dispose()
                da.Dispose()
            End Try
        End Function
#End Region
        ''' <summary>
        ''' Use The Receiver Values Delete Command
        ''' </summary>
        ''' <param name="FieldValues"></param>
        ''' <param name="_GID"></param>
        ''' <remarks></remarks>
        Public Overrides Sub db_Delete(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String)
            ' Deletes the row whose primary-key values are held in the panel's controls. Every key
            ' column must have a control. Empty values are bound as 0 for numeric types and as a
            ' single space otherwise, as in the collection overload.
            Dim da As BaseDataProvider = DbSelector.GetDbClass
            Dim TableName As String = ModularService.GetTableName(_GID)
            Dim dt As DataTable = da.GetDataTableSchemaOnly(TableName)
            Dim cmd As OracleCommand = CType(da.GetCommand(), OracleCommand)
            Dim Sql As String
            Dim tmpSql As String
            Dim fieldName As String
            Dim ControlVal As Object
            Dim tmpControlVal As String
            Dim FReceiver As iWebControl


            For Each _pk As DataColumn In dt.PrimaryKey
                fieldName = _pk.ColumnName

                FReceiver = CType(FieldValues.FindControl(fieldName), iWebControl)

                ' Raised outside the Try after releasing the command, the schema table and the
                ' provider, so the caller receives a plain Exception rather than an oException.
                If FReceiver Is Nothing Then
                    cmd.Dispose()
                    dt.Dispose()
                    da.Dispose()
                    Throw New Exception(fieldName & " is primary key ,but can't be found in page.Please check  whether " & fieldName & " is added at page.")
                End If

                If tmpSql = "" Then
                    tmpSql = fieldName & "=:p" & fieldName
                Else
                    tmpSql = tmpSql & " and " & fieldName & "=:p" & fieldName
                End If

                ControlVal = FReceiver.iValue

                If ControlVal Is Nothing Or ControlVal = "" Then

                    tmpControlVal = _pk.DataType.ToString()

                    Select Case tmpControlVal
                        Case "System.Decimal", "System.Double", _
                        "System.Single", "System.Byte", "System.Int16", _
                        "System.Int32", "System.Int64"
                            ControlVal = 0
                        Case Else
                            ControlVal = " "
                    End Select
                End If

                Dim PVal As New OracleParameter(":p" & fieldName, ControlVal)
                cmd.Parameters.Add(PVal)
            Next

            dt.Dispose()

            Try
                Sql = "delete from " & TableName & " where " & tmpSql
                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                Throw New oException(ex)
            Finally
                cmd.Dispose()
                da.Dispose()
            End Try

        End Sub

#Region "NV_Insert"
        ''' <summary>
        ''' Inserts one row from a name/value collection whose keys name columns, matched without
        ''' regard to case. Read-only and auto-increment columns are skipped, so generated values
        ''' come from the database. With _dbCommand, the caller's command is used along with its
        ''' connection and any transaction set on it, and only its parameters are cleared
        ''' afterwards. Without it, a command is created on this provider's connection and disposed
        ''' at the end. Returns True whenever no exception escapes.
        ''' </summary>
        Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As IDbCommand = Nothing) As Boolean
            Dim dbConnection As BaseDataProvider = DbSelector.GetDbClass
            Dim dt As DataTable = dbConnection.GetDataTableSchemaOnly(TableName)
            Dim cmd As IDbCommand = _dbCommand

            ' An owned command gets the provider's connection; a caller's command keeps whatever
            ' connection it already has.
            If cmd Is Nothing Then
                cmd = dbConnection.GetCommand
                cmd.Connection = dbConnection.GetConnection
            End If

            Dim HasColumn As Boolean = False
            Dim IsPK As Boolean = False
            Dim IsReadOnly As Boolean
            Dim IsAutoIncrement As Boolean
            Dim ColValue As Object
            Dim ColType As String

            Dim FirstFieldsName As String = ""
            Dim SecondFieldsName As String = ""
            Dim AutoIncrementField As String = ""
            Dim PVal As OracleParameter
            Dim Sql As String = ""
            For Each Col As DataColumn In dt.Columns
                HasColumn = False
                IsPK = False
                IsReadOnly = Col.ReadOnly
                IsAutoIncrement = Col.AutoIncrement

                If IsAutoIncrement Then
                    AutoIncrementField = Col.ColumnName
                End If

                ' A column is used only when some key matches its name ignoring case; keys that
                ' match no column are ignored.
                For Each FieldName As String In FieldsAndValues.AllKeys
                    If LCase(FieldName) = LCase(Col.ColumnName) Then
                        HasColumn = True
                        Exit For
                    End If
                Next

                If HasColumn And Not IsReadOnly And Not IsAutoIncrement Then

                    For Each pk As DataColumn In dt.PrimaryKey
                        If pk.ColumnName.ToUpper = Col.ColumnName.ToUpper Then
                            IsPK = True
                            Exit For
                        End If
                    Next

                    If FirstFieldsName = "" Then
                        FirstFieldsName = FirstFieldsName & Col.ColumnName
                    Else
                        FirstFieldsName = FirstFieldsName & "," & Col.ColumnName
                    End If

                    If SecondFieldsName = "" Then
                        SecondFieldsName = SecondFieldsName & ":p" & Col.ColumnName
                    Else
                        SecondFieldsName = SecondFieldsName & ",:p" & Col.ColumnName
                    End If

                    ' A default NameValueCollection compares keys without regard to case, so
                    ' fetching by the schema's spelling finds a value stored under "name" for
                    ' column NAME.
                    ColValue = FieldsAndValues(Col.ColumnName)
                    ColType = Col.DataType.ToString

                    ' Only numeric types are converted; strings, dates and all other types are
                    ' bound as the text from the collection. Empty numeric text becomes DBNull for
                    ' nullable columns and 0 otherwise. Non-empty text goes through Visual Basic
                    ' conversion: "12.50" becomes the Decimal 12.50, and integer columns round
                    ' half to even, so "2.5" becomes 2. Text that isn't a number raises
                    ' InvalidCastException before any SQL runs.
                    Select Case ColType
                        Case "System.Decimal", "System.Double", "System.Single"
                            If ColValue = "" Then
                                If Col.AllowDBNull Then
                                    ColValue = DBNull.Value
                                Else
                                    ColValue = 0
                                End If
                            Else
                                ColValue = CType(ColValue, Decimal)
                            End If

                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If ColValue = "" Then
                                If Col.AllowDBNull Then
                                    ColValue = DBNull.Value
                                Else
                                    ColValue = 0
                                End If
                            Else
                                ColValue = CType(ColValue, Int64)
                            End If
                    End Select

                    ' Parameter names follow the schema's column name, matching the placeholder
                    ' list built above.
                    PVal = New OracleParameter(":p" & Col.ColumnName, ColValue)
                    cmd.Parameters.Add(PVal)

                End If
            Next

            dt.Dispose()

            ' For example, "insert into T(NAME,QTY) values (:pNAME,:pQTY)".
            Sql = "insert into " & TableName & "(" & FirstFieldsName & ") values (" & SecondFieldsName & ")"
            ' A caller's command on a closed connection is opened here, once the values are
            ' converted; an open one is used as is.
            If cmd.Connection.State = System.Data.ConnectionState.Closed Then cmd.Connection.Open()

            Try
                cmd.CommandText = Sql
                cmd.ExecuteNonQuery()
            Catch ex As System.Data.SqlClient.SqlException
                Throw New oException(ex)
            Finally
                ' An owned command is disposed and this provider disconnected. A caller's command
                ' only has its parameters cleared so it can serve the next statement, and its
                ' connection is not closed here.
                If _dbCommand Is Nothing Then
                    cmd.Dispose()
                    dbConnection.Disconnect()
                    FieldsAndValues = Nothing
                Else
                    cmd.Parameters.Clear()
                End If
            End Try
            Return True
        End Function
#End Region
#Region "NV_Update"
        ''' <summary>
        ''' Updates one row from a name/value collection. Supplied columns that are primary keys
        ''' form the WHERE clause, and the remaining writable, non-auto-increment ones form the SET
        ''' list. For {ID: "5", NAME: "x"} with key ID this runs "update T set NAME=:pNAME where
        ''' ID=:pID". When no non-key column is supplied nothing is executed, but True is still
        ''' returned.
        ''' </summary>
        Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As IDbCommand = Nothing) As Boolean
            Dim dbConnection As BaseDataProvider = DbSelector.GetDbClass
            Dim dt As DataTable = dbConnection.GetDataTableSchemaOnly(TableName)
            ' The caller's command is assigned to an OracleCommand variable, so it must be an
            ' OracleCommand or the assignment fails at run time.
            Dim cmd As OracleCommand = _dbCommand

            If cmd Is Nothing Then
                cmd = dbConnection.GetCommand
                cmd.Connection = dbConnection.GetConnection
            End If

            Dim HasColumn As Boolean = False
            Dim IsPK As Boolean = False
            Dim IsReadOnly As Boolean
            Dim IsAutoIncrement As Boolean
            Dim ColValue As Object
            Dim ColType As String

            Dim FirstFieldsName As String = ""
            Dim SecondFieldsName As String = ""
            Dim WhereCondition As String = ""
            Dim AutoIncrementField As String = ""
            Dim Sql As String = ""

            For Each Col As DataColumn In dt.Columns
                HasColumn = False
                IsPK = False
                IsReadOnly = Col.ReadOnly
                IsAutoIncrement = Col.AutoIncrement

                If IsAutoIncrement Then
                    AutoIncrementField = Col.ColumnName
                End If

                For Each FieldName As String In FieldsAndValues.AllKeys
                    If LCase(FieldName) = LCase(Col.ColumnName) Then
                        HasColumn = True
                        Exit For
                    End If
                Next

                If HasColumn Then

                    For Each pk As DataColumn In dt.PrimaryKey
                        If pk.ColumnName.ToUpper = Col.ColumnName.ToUpper Then
                            IsPK = True
                            Exit For
                        End If
                    Next

                    ' Key columns enter the WHERE clause even when read-only or auto-increment;
                    ' other columns are used only when writable and not generated.
                    If IsPK Or (Not IsReadOnly And Not IsAutoIncrement) Then

                        If IsPK Then
                            If WhereCondition = "" Then
                                WhereCondition = WhereCondition & Col.ColumnName & "=:p" & Col.ColumnName
                            Else
                                WhereCondition = WhereCondition & " and " & Col.ColumnName & "=:p" & Col.ColumnName
                            End If

                        ElseIf Not IsReadOnly And Not IsAutoIncrement Then
                            If FirstFieldsName = "" Then
                                FirstFieldsName = FirstFieldsName & Col.ColumnName & "=:p" & Col.ColumnName
                            Else
                                FirstFieldsName = FirstFieldsName & "," & Col.ColumnName & "=:p" & Col.ColumnName
                            End If

                        End If

                        ColValue = FieldsAndValues(Col.ColumnName)
                        ColType = Col.DataType.ToString

                        Select Case ColType
                            Case "System.Decimal", "System.Double", "System.Single"
                                If ColValue = "" Then
                                    If Col.AllowDBNull Then
                                        ColValue = DBNull.Value
                                    Else
                                        ColValue = 0
                                    End If
                                Else
                                    ColValue = CType(ColValue, Decimal)
                                End If

                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If ColValue = "" Then
                                    If Col.AllowDBNull Then
                                        ColValue = DBNull.Value
                                    Else
                                        ColValue = 0
                                    End If
                                Else
                                    ColValue = CType(ColValue, Int64)
                                End If
                            ' Unlike NV_Insert, an empty date is bound here as DBNull, so clearing
                            ' a date field clears the column.
                            Case "System.DateTime"
                                If ColValue = "" Then
                                    ColValue = DBNull.Value
                                End If
                        End Select

                        Dim PVal As New OracleParameter(":p" & Col.ColumnName, ColValue)
                        cmd.Parameters.Add(PVal)
                    End If
                End If
            Next

            dt.Dispose()

            Sql = "update " & TableName & " set " & FirstFieldsName & " where " & WhereCondition
            ' Opened before the check below, so a caller's closed connection is opened even when
            ' no statement runs.
            If cmd.Connection.State = System.Data.ConnectionState.Closed Then cmd.Connection.Open()

            Try

                ' Trim keeps an update with an empty SET list from being run.
                If Not Trim(FirstFieldsName) = "" Then
                    cmd.CommandText = Sql
                    cmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw New oException(ex)
            Finally
                If _dbCommand Is Nothing Then
                    cmd.Dispose()
                    dbConnection.Disconnect()
                    FieldsAndValues = Nothing
                Else
                    cmd.Parameters.Clear()
                End If
            End Try
            Return True
        End Function
#End Region
#Region "NV_Update by WhereKeysAndValues"
        ''' <summary>
        ''' Updates every row matching WhereKeysAndValues with the writable columns in
        ''' FieldsAndValues. Where values are bound as ":w" parameters and set values as ":p" ones,
        ''' so the same column can be both tested and changed: {STATUS: "new"} where {STATUS: "old"}
        ''' gives "update T set STATUS=:pSTATUS where STATUS=:wSTATUS". Key columns get no special
        ''' treatment here, so a writable key can itself be changed.
        ''' </summary>
        Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, Optional ByVal _dbCommand As IDbCommand = Nothing) As Boolean
            Dim dbConnection As BaseDataProvider = DbSelector.GetDbClass
            Dim dt As DataTable = dbConnection.GetDataTableSchemaOnly(TableName)
            Dim cmd As IDbCommand = _dbCommand

            If cmd Is Nothing Then
                cmd = dbConnection.GetCommand
                cmd.Connection = dbConnection.GetConnection
            End If

            Dim HasColumn As Boolean = False
            Dim IsPK As Boolean = False
            Dim IsReadOnly As Boolean
            Dim IsAutoIncrement As Boolean
            Dim ColValue As Object
            Dim ColType As String

            Dim FirstFieldsName As String = ""
            Dim SecondFieldsName As String = ""
            Dim WhereCondition As String = ""
            Dim AutoIncrementField As String = ""
            Dim Sql As String = ""
            Dim PVal As OracleParameter

            For Each key As String In WhereKeysAndValues.AllKeys

                ' Where keys that name no column of the table are dropped without notice. Their
                ' values are bound as the raw strings, without the type conversion applied to SET
                ' values.
                If dt.Columns.IndexOf(key) > -1 Then
                    If Not WhereCondition = "" Then WhereCondition = WhereCondition & " and "
                    WhereCondition = WhereCondition & key & "=:w" & key

                    PVal = New OracleParameter(":w" & key, WhereKeysAndValues(key))
                    cmd.Parameters.Add(PVal)
                End If
            Next

            For Each Col As DataColumn In dt.Columns
                HasColumn = False
                IsPK = False
                IsReadOnly = Col.ReadOnly
                IsAutoIncrement = Col.AutoIncrement

                If IsAutoIncrement Then
                    AutoIncrementField = Col.ColumnName
                End If

                For Each FieldName As String In FieldsAndValues.AllKeys
                    If FieldName.ToUpper = Col.ColumnName.ToUpper Then
                        HasColumn = True
                        Exit For
                    End If
                Next

                ' Read-only and auto-increment columns are left out of SET even when supplied.
                If HasColumn And Not IsReadOnly And Not IsAutoIncrement Then

                    If FirstFieldsName = "" Then
                        FirstFieldsName = FirstFieldsName & Col.ColumnName & "=:p" & Col.ColumnName
                    Else
                        FirstFieldsName = FirstFieldsName & "," & Col.ColumnName & "=:p" & Col.ColumnName
                    End If


                    ColValue = FieldsAndValues(Col.ColumnName)
                    ColType = Col.DataType.ToString

                    Select Case ColType
                        Case "System.Decimal", "System.Double", "System.Single"
                            If ColValue = "" Then
                                If Col.AllowDBNull Then
                                    ColValue = DBNull.Value
                                Else
                                    ColValue = 0
                                End If
                            Else
                                ColValue = CType(ColValue, Decimal)
                            End If

                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If ColValue = "" Then
                                If Col.AllowDBNull Then
                                    ColValue = DBNull.Value
                                Else
                                    ColValue = 0
                                End If
                            Else
                                ColValue = CType(ColValue, Int64)
                            End If
                        Case "System.DateTime"
                            If ColValue = "" Then
                                ColValue = DBNull.Value
                            End If
                    End Select

                    Dim tmpPVal As New OracleParameter(":p" & Col.ColumnName, ColValue)
                    cmd.Parameters.Add(tmpPVal)

                End If
            Next

            dt.Dispose()

            Sql = "update " & TableName & " set " & FirstFieldsName & " where " & WhereCondition
            If cmd.Connection.State = System.Data.ConnectionState.Closed Then cmd.Connection.Open()

            Try

                ' With an empty SET list nothing runs, and the where parameters stay bound until
                ' the Finally clears them or disposes the command.
                If Not Trim(FirstFieldsName) = "" Then
                    cmd.CommandText = Sql
                    cmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Throw New oException(ex)
            Finally
                If _dbCommand Is Nothing Then
                    cmd.Dispose()
                    dbConnection.Disconnect()
                    FieldsAndValues = Nothing
                Else
                    cmd.Parameters.Clear()
                End If
            End Try
            Return True
        End Function
#End Region

#Region "DB_SaveDataTable"

        ''' <summary>
        ''' Saves every row of a DataTable into a database table inside one transaction on this
        ''' provider's own connection. The target is _TableName or, when that is empty, the
        ''' DataTable's own name, and only columns present in both the DataTable and the database
        ''' schema are written. Each row replaces any row with the same primary key by a delete
        ''' followed by an insert in one PL/SQL block. The first failing row rolls back every row
        ''' saved before it.
        ''' </summary>
        Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, Optional ByVal _TableName As String = "") As String

            Dim dbConnection As BaseDataProvider = DbSelector.GetDbClass
            Dim cmd As IDbCommand
            Dim dtSource As New DataTable
            ' Working on a copy keeps the caller's table and its row states untouched by the
            ' AcceptChanges call below.
            dtSource = FieldValues.Copy
            Dim dtSchema As DataTable
            Dim BaseTable As String
            If _TableName = "" Then
                BaseTable = dtSource.TableName
            Else
                BaseTable = _TableName
            End If
            Dim dtTarget As New DataTable


            dtSchema = dbConnection.GetDataTableSchemaOnly(BaseTable)
            ' The copy keeps the schema's primary key; columns the source lacks are then dropped
            ' so they are not written.
            dtTarget = dtSchema.Copy
            For Each col As DataColumn In dtSchema.Columns
                If dtSource.Columns.IndexOf(col.ColumnName) < 0 Then
                    dtTarget.Columns.Remove(col.ColumnName)
                End If
            Next


            dtSource.AcceptChanges()
            dtTarget.AcceptChanges()

            dtSchema.Dispose()

            cmd = dbConnection.GetCommand()
            dbConnection.GetConnection.Open()
            cmd.Connection = dbConnection.GetConnection

            ' The statement for every row runs under this transaction, which is committed only
            ' after the last row.
            Dim OraTran As OracleTransaction = CType(dbConnection.GetConnection.BeginTransaction, OracleTransaction)
            cmd.Transaction = OraTran

            Dim strOraSQL As String
            Dim strSql As String
            Dim strField As String
            Dim strAutoIncrementField As String
            Dim strValue1 As String
            Dim strDeleteSql As String = ""
            Try

                For Each dr As DataRow In dtSource.Rows
                    strAutoIncrementField = ""
                    Dim strValue As String = ""
                    ' Parameters are rebuilt for each row on the same command.
                    cmd.Parameters.Clear()
                    strField = ""
                    strValue1 = ""
                    strDeleteSql = " Where "
                    Dim bIsPK As Boolean = False
                    Dim bIsReadyOnly As Boolean = False
                    Dim bIsAutoIncrement As Boolean = False

                    For Each colTarget As DataColumn In dtTarget.Columns

                        bIsPK = False
                        bIsReadyOnly = False
                        bIsAutoIncrement = False
                        strValue = ""
                        strOraSQL = ""
                        Dim ColName As String = colTarget.ColumnName
                        bIsReadyOnly = colTarget.ReadOnly
                        bIsAutoIncrement = colTarget.AutoIncrement
                        If bIsAutoIncrement Then strAutoIncrementField = ColName
                        ' Each key column adds "COL=:pCOL and " to the delete clause; the trailing
                        ' "and " is trimmed after the loop.
                        For Each PTK As DataColumn In dtTarget.PrimaryKey
                            If ColName.ToLower = PTK.ColumnName.ToLower Then
                                bIsPK = True
                                strDeleteSql = strDeleteSql + ColName + "=:p" + ColName + " and "
                                Exit For
                            End If
                        Next
                        ' Writable, non-generated columns go into the insert with a ":p"
                        ' placeholder. A key column is bound here as well, and the delete clause
                        ' reuses that same parameter.
                        If (Not bIsReadyOnly And Not bIsAutoIncrement) Then

                            If strField = "" Then
                                strField = ColName
                            Else
                                strField = strField + "," + ColName
                            End If


                            If strValue1 = "" Then
                                strValue1 = ":p" + ColName
                            Else
                                strValue1 = strValue1 + ",:p" + ColName
                            End If

                            Dim odbColValue As Object = dr.Item(ColName)


                            ' Numeric columns take the row value when IsNumeric accepts it.
                            ' Otherwise, including DBNull and text such as "abc", they become
                            ' DBNull for nullable columns and 0 for the rest. Other types are
                            ' bound as stored in the row.
                            Select Case colTarget.DataType.ToString
                                Case "System.Decimal", "System.Double", _
                                     "System.Single"
                                    If Not IsNumeric(odbColValue) Then

                                        If colTarget.AllowDBNull Then
                                            odbColValue = DBNull.Value
                                        Else
                                            odbColValue = 0
                                        End If
                                    Else
                                        odbColValue = CType(odbColValue, Decimal)

                                    End If
                                Case "System.Byte", "System.Int16", "System.Int32", _
                                    "System.Int64"
                                    If Not IsNumeric(odbColValue) Then

                                        If colTarget.AllowDBNull Then
                                            odbColValue = DBNull.Value
                                        Else
                                            odbColValue = 0
                                        End If

                                    Else
                                        odbColValue = CType(odbColValue, Int64)
                                    End If

                            End Select

                            Dim pVal As OracleParameter = New OracleParameter(":p" & ColName, odbColValue)
                            cmd.Parameters.Add(pVal)
                        ElseIf bIsPK = True Then
                            Dim odbColValue As Object = dr.Item(ColName)
                            Dim pVal As OracleParameter = New OracleParameter(":p" & ColName, odbColValue)
                            cmd.Parameters.Add(pVal)

                        End If
                    Next

                    ' Left(..., Len - 4) drops the final "and " and keeps a trailing space, so "
                    ' Where ID=:pID and " becomes " Where ID=:pID " and the statement reads
                    ' "Delete From T Where ID=:pID ;". Without a primary key no delete is issued
                    ' and rows are only inserted.
                    If strDeleteSql <> " Where " Then
                        strDeleteSql = Left(strDeleteSql, Len(strDeleteSql) - 4)
                        strDeleteSql = "Delete From " & BaseTable & strDeleteSql & ";"

                    Else
                        strDeleteSql = ""
                    End If

                    ' The delete and the insert go as one anonymous PL/SQL block, e.g. "BEGIN
                    ' Delete From T Where ID=:pID ; insert into T(ID,NAME) values (:pID,:pNAME);
                    ' END;".
                    strSql = "BEGIN " & strDeleteSql & " insert into " & BaseTable & "(" & strField & ") " & "values (" & strValue1 & "); END;"

                    Try
                        cmd.CommandText = strSql
                        cmd.ExecuteNonQuery()
                    Catch ex As OracleException
                        ' Error 1 is reported with the table name; any other Oracle error carries
                        ' the failing statement text in its message.
                        If ex.Code = 1 Then
                            Throw New Exception("TableName:" & BaseTable & "      Record has already Existed")
                        Else
                            Throw New Exception("Sql:" & strSql & "<br />Err:" & ex.Message)
                        End If
                    End Try
                Next
                OraTran.Commit()
            Catch ex As Exception
                ' The rollback undoes every row of this call, and the new exception keeps only the
                ' message, not the inner exception.
                OraTran.Rollback()
                Throw New Exception(ex.Message)

            Finally
                cmd.Dispose()
                dtSource.Dispose()
                dtTarget.Dispose()
                ' Runs after the commit or the rollback, so the provider's connection is closed
                ' whatever the outcome.
                dbConnection.Disconnect()
            End Try
            ' The return value is always the empty string; failures are reported only by
            ' exception.
            Return ""
        End Function
        ''' <summary>
        ''' Same row-by-row delete-and-insert save as the other overload, but run on _dbCommand when
        ''' one is given, so it joins whatever connection and transaction the caller set on that
        ''' command. This overload starts, commits and rolls back no transaction itself. Failures
        ''' surface as a plain Exception carrying only the message.
        ''' </summary>
        Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, ByVal _dbCommand As System.Data.IDbCommand, Optional ByVal _TableName As String = "") As String

            Dim dbConnection As BaseDataProvider = DbSelector.GetDbClass
            Dim cmd As IDbCommand
            Dim dtSource As New DataTable
            dtSource = FieldValues.Copy
            Dim dtSchema As DataTable
            Dim BaseTable As String
            If _TableName = "" Then
                BaseTable = dtSource.TableName
            Else
                BaseTable = _TableName
            End If
            Dim dtTarget As New DataTable


            dtSchema = dbConnection.GetDataTableSchemaOnly(BaseTable)
            dtTarget = dtSchema.Copy
            For Each col As DataColumn In dtSchema.Columns
                If dtSource.Columns.IndexOf(col.ColumnName) < 0 Then
                    dtTarget.Columns.Remove(col.ColumnName)
                End If
            Next


            dtSource.AcceptChanges()
            dtTarget.AcceptChanges()

            dtSchema.Dispose()

            cmd = _dbCommand
            If cmd Is Nothing Then
                cmd = dbConnection.GetCommand()
                cmd.Connection = dbConnection.GetConnection
            End If
            ' A caller's closed connection is opened here and is not closed afterwards.
            If cmd.Connection.State = ConnectionState.Closed Then
                cmd.Connection.Open()
            End If

            Dim strOraSQL As String
            Dim strSql As String
            Dim strField As String
            Dim strAutoIncrementField As String
            Dim strValue1 As String
            Dim strDeleteSql As String = ""
            Try

                For Each dr As DataRow In dtSource.Rows

                    cmd.Parameters.Clear()
                    strAutoIncrementField = ""
                    Dim strValue As String = ""

                    strField = ""
                    strValue1 = ""
                    strDeleteSql = " Where "
                    Dim bIsPK As Boolean = False
                    Dim bIsReadyOnly As Boolean = False
                    Dim bIsAutoIncrement As Boolean = False

                    For Each colTarget As DataColumn In dtTarget.Columns

                        bIsPK = False
                        bIsReadyOnly = False
                        bIsAutoIncrement = False
                        strValue = ""
                        strOraSQL = ""
                        Dim ColName As String = colTarget.ColumnName
                        bIsReadyOnly = colTarget.ReadOnly
                        bIsAutoIncrement = colTarget.AutoIncrement
                        If bIsAutoIncrement Then strAutoIncrementField = ColName
                        For Each PTK As DataColumn In dtTarget.PrimaryKey
                            If ColName.ToLower = PTK.ColumnName.ToLower Then
                                bIsPK = True
                                strDeleteSql = strDeleteSql + ColName + "=:p" + ColName + " and "
                                Exit For
                            End If
                        Next
                        If (Not bIsReadyOnly And Not bIsAutoIncrement) Then

                            If strField = "" Then
                                strField = ColName
                            Else
                                strField = strField + "," + ColName
                            End If


                            If strValue1 = "" Then
                                strValue1 = ":p" + ColName
                            Else
                                strValue1 = strValue1 + ",:p" + ColName
                            End If

                            Dim odbColValue As Object = dr.Item(ColName)


                            Select Case colTarget.DataType.ToString
                                Case "System.Decimal", "System.Double", _
                                     "System.Single"
                                    If Not IsNumeric(odbColValue) Then

                                        If colTarget.AllowDBNull Then
                                            odbColValue = DBNull.Value
                                        Else
                                            odbColValue = 0
                                        End If
                                    Else
                                        odbColValue = CType(odbColValue, Decimal)

                                    End If
                                Case "System.Byte", "System.Int16", "System.Int32", _
                                    "System.Int64"
                                    If Not IsNumeric(odbColValue) Then

                                        If colTarget.AllowDBNull Then
                                            odbColValue = DBNull.Value
                                        Else
                                            odbColValue = 0
                                        End If

                                    Else
                                        odbColValue = CType(odbColValue, Int64)
                                    End If

                            End Select

                            Dim pVal As OracleParameter = New OracleParameter(":p" & ColName, odbColValue)
                            cmd.Parameters.Add(pVal)
                        ElseIf bIsPK = True Then
                            Dim odbColValue As Object = dr.Item(ColName)
                            Dim pVal As OracleParameter = New OracleParameter(":p" & ColName, odbColValue)
                            cmd.Parameters.Add(pVal)

                        End If
                    Next

                    If strDeleteSql <> " Where " Then
                        strDeleteSql = Left(strDeleteSql, Len(strDeleteSql) - 4)
                        strDeleteSql = "Delete From " & BaseTable & strDeleteSql & ";"

                    Else
                        strDeleteSql = ""
                    End If

                    strSql = "BEGIN " & strDeleteSql & " insert into " & BaseTable & "(" & strField & ") " & "values (" & strValue1 & "); END;"

                    Try
                        cmd.CommandText = strSql
                        cmd.ExecuteNonQuery()
                    Catch ex As OracleException
                        If ex.Code = 1 Then
                            Throw New Exception("TableName:" & BaseTable & "      Record has already Existed")
                        Else
                            Throw New Exception("Sql:" & strSql & "<br />Err:" & ex.Message)
                        End If
                    End Try
                Next

            Catch ex As Exception
                Throw New Exception(ex.Message)

            Finally
                ' A caller's command keeps its connection and only has its parameters cleared; the
                ' copied tables, an owned command and this provider are released only when no
                ' command was supplied.
                If _dbCommand Is Nothing Then
                    cmd.Dispose()
                    dtSource.Dispose()
                    dtTarget.Dispose()
                    dbConnection.Disconnect()
                Else
                    _dbCommand.Parameters.Clear()
                End If

            End Try
            Return ""
        End Function

#End Region


#Region "NV_Delete"
        ''' <summary>
        ''' Deletes the rows matching those keys of WhereKeysAndValues that name primary-key
        ''' columns, ignoring case; all other keys are ignored. Returns True after running the
        ''' delete, and False without touching the database when no key matched. Empty numeric key
        ''' values are bound as 0.
        ''' </summary>
        Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As IDbCommand = Nothing) As Boolean
            Dim dbConnection As BaseDataProvider = DbSelector.GetDbClass
            Dim dt As DataTable = dbConnection.GetDataTableSchemaOnly(TableName)
            Dim cmd As IDbCommand = _dbCommand

            If cmd Is Nothing Then
                cmd = dbConnection.GetCommand
                cmd.Connection = dbConnection.GetConnection
            End If

            Dim ColValue As Object
            Dim ColType As String
            Dim WhereCondition As String = ""
            Dim DeleteSQL As String = ""
            Dim PVal As OracleParameter
            For Each Key As String In WhereKeysAndValues.AllKeys
                For Each col As DataColumn In dt.PrimaryKey
                    If LCase(Key) = LCase(col.ColumnName) Then
                        If Not WhereCondition = "" Then WhereCondition = WhereCondition & " and "
                        ' The placeholder uses the caller's spelling of the key, and the parameter
                        ' below is given the same name, so the two always match.
                        WhereCondition = WhereCondition & Key & "=:p" & Key

                        ' Fetched by the schema's spelling; a default NameValueCollection finds it
                        ' regardless of case.
                        ColValue = WhereKeysAndValues(col.ColumnName)
                        ColType = col.DataType.ToString

                        Select Case ColType
                            Case "System.Decimal", "System.Double", "System.Single"
                                If ColValue = "" Then
                                    ColValue = 0
                                Else
                                    ColValue = CType(ColValue, Decimal)
                                End If

                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If ColValue = "" Then
                                    ColValue = 0
                                Else
                                    ColValue = CType(ColValue, Int64)
                                End If
                        End Select

                        PVal = New OracleParameter(":p" & Key, ColValue)
                        cmd.Parameters.Add(PVal)
                    End If
                Next
            Next

            dt.Dispose()

            ' With no key condition no statement runs, so a call without matching keys never
            ' deletes the whole table.
            If Not WhereCondition = "" Then
                DeleteSQL = "delete from " & TableName & " Where " & WhereCondition
                If cmd.Connection.State = System.Data.ConnectionState.Closed Then cmd.Connection.Open()
                Try
                    cmd.CommandText = DeleteSQL
                    cmd.ExecuteNonQuery()
                Catch ex As System.Data.SqlClient.SqlException
                    If ex.Number = 2627 Then
                        Throw New Exception(iMessage.GetString("RecordExists"))
                    Else
                        Throw New Exception("Sql:" & DeleteSQL & "<br />Err:" & ex.Message)
                    End If
                Finally
                    If _dbCommand Is Nothing Then
                        cmd.Dispose()
                    Else
                        cmd.Parameters.Clear()
                    End If

                    ' Called on both branches of the Finally, so this provider is disconnected
                    ' even when the caller supplied the command.
                    dbConnection.Disconnect()
                End Try
                Return True
            Else
                If _dbCommand Is Nothing Then
                    cmd.Dispose()
                    dbConnection.Disconnect()
                    WhereKeysAndValues = Nothing
                Else
                    cmd.Parameters.Clear()
                End If
                ' False signals that no primary-key column was supplied.
                Return False
            End If
        End Function
#End Region
#Region "NV_Delete + _GID"

        ''' <summary>
        ''' Calls DB_Behavior with "bd", then the delete, then DB_Behavior with "ad", all on the
        ''' caller's command when one is given. The second call is skipped when the delete throws,
        ''' but still runs when NV_Delete returns False.
        ''' </summary>
        Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
            DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "bd")
            ' NV_Delete receives the collection by value, so setting its own parameter to Nothing
            ' does not affect the collection passed to the second DB_Behavior call.
            Dim Deleted As Boolean = NV_Delete(WhereKeysAndValues, TableName, dbCommand)
            DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "ad")
            Return Deleted
        End Function
#End Region
#Region "NV_Insert + _GID"

        ''' <summary>
        ''' Same wrapping for inserts, with "bi" and "ai"; the second call sees the same collection,
        ''' since NV_Insert clears only its own reference to it.
        ''' </summary>
        Public Overrides Function NV_Insert(ByVal FieldsAndValues As Specialized.NameValueCollection, ByVal TableName As String, _
             ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "bi")
            Dim Inserted As Boolean = NV_Insert(FieldsAndValues, TableName, dbCommand)
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "ai")
            Return Inserted
        End Function
#End Region
#Region "NV_Update + _GID"

        ''' <summary>
        ''' Same wrapping for updates, with "bu" and "au". NV_Update returns True whenever it does
        ''' not throw, so the second call runs even when no SET column was supplied.
        ''' </summary>
        Public Overrides Function NV_Update(ByVal FieldsAndValues As Specialized.NameValueCollection, ByVal TableName As String, _
             ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "bu")
            Dim Updated As Boolean = NV_Update(FieldsAndValues, TableName, dbCommand)
            DB_Behavior(dbCommand, FieldsAndValues, _GID, "au")
            Return Updated
        End Function
#End Region

    End Class
End Namespace
