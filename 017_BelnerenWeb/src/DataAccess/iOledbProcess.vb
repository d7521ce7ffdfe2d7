' Builds and runs single-row insert, update, select and delete statements by reading a table's
' schema from db.GetDataTableSchemaOnly and matching each column by name to a web control (found
' with FindControl) or to a key in a NameValueCollection. Values are bound as OleDbParameters
' named DbSelector.ParameterHead plus the column name. OleDb binds parameters by position, so
' every method adds them in the order their placeholders appear in the SQL text, and holds key
' parameters back until after SET ones. Columns that ModularService types as "idy" take a
' sequence's NEXTVAL, written straight into the SQL. Each method that builds SQL ends by calling
' Dispose or Disconnect on the shared db provider, and a command passed in by a caller is never
' disposed, only cleared of parameters.
Imports System.Data.OleDb
Namespace DataAccess

''' <summary>
''' OleDb implementation of BaseDataProcess; every method works through the single db provider
''' chosen by the constructors.
''' </summary>
Public Class iOledbProcess
    Inherits BaseDataProcess

    ''' <summary>
    ''' Supplies schemas, commands, connections and readers; set only by the constructors and shared
    ''' by all methods, each of which releases it with Dispose or Disconnect when done.
    ''' </summary>
    Dim db As BaseDataProvider = Nothing

    ''' <summary>
    ''' Uses whatever provider DbSelector.GetDbClass returns with no arguments.
    ''' </summary>
    Sub New()
        db = DbSelector.GetDbClass()
    End Sub

    ''' <summary>
    ''' Points this instance at the given connection string and database type instead of the default
    ''' provider.
    ''' </summary>
    Sub New(ByVal ConnectionString As String, ByVal DataBaseType As System.Data.DbType)
        db = DbSelector.GetDbClass(ConnectionString, DataBaseType)
    End Sub

    ''' <summary>
    ''' Gives numeric SQL literal text: Convert.ToDecimal parses a string with the current culture,
    ''' then the invariant ToString always writes '.' as the decimal separator. Example: the integer
    ''' 7 becomes "7". Text that is not a number throws FormatException before any SQL runs.
    ''' </summary>
    Private Shared Function ToNumericLiteral(ByVal Value As Object) As String
        Return Convert.ToDecimal(Value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Inserts one row from the controls in FieldValues and returns a WHERE condition that selects
    ''' the new row, built from literal key values rather than parameters. Columns with no matching
    ''' control are left out of the insert, and a key column with no control aborts before any SQL
    ''' runs. Example: string key Code = ab'c plus an "idy" key ID whose sequence CURRVAL reads 42
    ''' returns "Code='ab''c' and ID=42".
    ''' </summary>
    Public Overrides Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String

        Dim TableName As String = ModularService.GetTableName(_GID)
        Dim tbWc As Belneren.Web.UI.WebControls.iWebControl

        ' The columns, their types, the ReadOnly flags and the PrimaryKey array of this table
        ' drive every decision in the loop below.
        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()
        ' Holds the name of the last "idy" column that had a control; after the insert, its
        ' sequence's CURRVAL is read back for that column.
        Dim _InnerQueryID As String
        ' Not reset between columns: each ordinary column with a value overwrites it, and each
        ' "idy" column sets it to the NEXTVAL text.
        Dim RealValue As Object
        Dim ColumnType As String
        Dim ApplyIDI As Boolean
        Dim _sqlColumns As String
        Dim _sqlValues As String
        Dim _sqlWhere As String

        ' Every key column's control goes in here, blank or not, and SetReadOnly is called on the
        ' set only after the insert succeeds.
        Dim parameterHash As New Hashtable    '用来保存主键控件的hash表.

        Dim Col As DataColumn
        ' One pass per schema column in schema order; that order fixes both the column list and
        ' the parameter order.
        For Each Col In dt.Columns
            Dim ColName As String = Col.ColumnName
            Dim is_primary_key As Boolean = False
            Dim ColIsReadOnly As Boolean = Col.ReadOnly

            '判断字段是否为主键.

            Dim ColKey As DataColumn
            For Each ColKey In dt.PrimaryKey
                If ColName = ColKey.ColumnName Then
                    is_primary_key = True
                    Exit For
                End If
            Next

            ' Controls are looked up by the exact column name; CType throws InvalidCastException
            ' if a control with that ID is not an iWebControl.
            tbWc = CType(FieldValues.FindControl(ColName), Belneren.Web.UI.WebControls.iWebControl)

            ' The schema table and the provider are released here because the Try/Finally further
            ' down has not been entered yet.
            If is_primary_key And tbWc Is Nothing Then '主键却不在页面上.
                dt.Dispose()
                db.Dispose()
                Throw New Exception(ColName & " is primary key ,but can't be found in page.Please check  whether " & ColName & " is added at page.")
            End If

            If Not tbWc Is Nothing Then
                '只获取主键控件.

                If is_primary_key Then
                    ' Recorded before the value check, so a key control is locked after a
                    ' successful insert even when it was blank.
                    parameterHash.Item(ColName) = tbWc  '下面是把修改过的主键设置成只读.
                End If

                ' A failed type lookup is not an error; the column is then handled as an ordinary
                ' column with an empty type.
                Try
                    ColumnType = ModularService.GetFieldTypeA(_GID, ColName)
                Catch ex As Exception
                    ColumnType = ""
                End Try


                ' For an "idy" column the value is SQL text, the sequence name from GetDefineDF
                ' followed by ".NEXTVAL". It is written unquoted into the VALUES list and is never
                ' bound as a parameter.
                If ColumnType = "idy" Then  '从序号获取.
                    RealValue = ModularService.GetDefineDF(_GID, ColName) & ".NEXTVAL"

                    ApplyIDI = True
                Else
                    ApplyIDI = False
                End If
                '取表单值
                If ApplyIDI Then
                    _InnerQueryID = ColName
                End If

                ' An ordinary column whose control is empty adds nothing, so the database supplies
                ' its default or null; an empty "idy" column is still inserted by the Else branch
                ' below.
                If tbWc.iValue <> "" Then
                    If ColumnType <> "idy" Then
                        RealValue = tbWc.iValue
                    End If

                    If RealValue Is Nothing Or RealValue = "" Then
                        Select Case Col.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single"
                                RealValue = 0
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                RealValue = 0
                            Case Else
                                RealValue = " "
                        End Select

                    End If

                    '组写insert语句
                    If Not ApplyIDI And Not ColIsReadOnly Then
                        ' Ordinary writable column: its name goes to the column list and a
                        ' ParameterHead placeholder to the values list. The matching parameter is
                        ' added later in the same pass, which keeps the two in step. Read-only
                        ' columns are skipped.
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If

                        If _sqlValues = "" Then
                            If ColumnType = "idy" Then
                                _sqlValues = RealValue
                            Else
                                _sqlValues = DbSelector.ParameterHead & ColName
                            End If
                        Else
                            If ColumnType = "idy" Then
                                _sqlValues = _sqlValues & "," & RealValue
                            Else
                                _sqlValues = _sqlValues & "," & DbSelector.ParameterHead & ColName
                            End If
                        End If
                    ElseIf ApplyIDI And Not ColIsReadOnly Then
                        ' Sequence column: the NEXTVAL text itself goes into the value list. For
                        ' example, a sequence named S puts S.NEXTVAL there.
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If

                        If _sqlValues = "" Then
                            _sqlValues = RealValue
                        Else
                            _sqlValues = _sqlValues & "," & RealValue
                        End If
                    End If

                    ' Sequence keys are skipped here; their value is added from CURRVAL after the
                    ' insert has run.
                    If is_primary_key And Not ApplyIDI Then
                        If _sqlWhere = "" Then
                            Select Case Col.DataType.ToString
                                Case "System.Decimal", "System.Double", "System.Single"
                                    _sqlWhere = ColName & "=" & ToNumericLiteral(RealValue)
                                Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    ' Integer key example: ID with value "7" gives ID=7.
                                    _sqlWhere = ColName & "=" & ToNumericLiteral(RealValue)
                                Case Else
                                    ' Example: string key Code holding ab'c gives Code='ab''c'.
                                    ' Each embedded quote is doubled so the literal stays closed.
                                    _sqlWhere = ColName & "='" & Replace(RealValue, "'", "''") & "'"
                            End Select

                        Else
                            ' Further keys are joined with " and " in schema order.
                            Select Case Col.DataType.ToString
                                Case "System.Decimal", "System.Double", "System.Single"
                                    _sqlWhere = _sqlWhere & " and " & ColName & "=" & ToNumericLiteral(RealValue)
                                Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    _sqlWhere = _sqlWhere & " and " & ColName & "=" & ToNumericLiteral(RealValue)
                                Case Else
                                    _sqlWhere = _sqlWhere & " and " & ColName & "='" & Replace(RealValue, "'", "''") & "'"
                            End Select

                        End If
                    End If

                    '组写Parameters
                    If Not ColumnType = "idy" And Not ColIsReadOnly Then
                        ' The condition is the same as the one for the column list (ApplyIDI is
                        ' true exactly when the type is "idy"), so the n-th placeholder and the
                        ' n-th parameter always name the same column.
                        Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, RealValue)
                        _dbComm.Parameters.Add(_dbPa)
                    End If
                Else
                    ' A blank "idy" control still gets NEXTVAL, because the sequence, not the
                    ' form, supplies the value.
                    If ApplyIDI And Not ColIsReadOnly Then
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If

                        If _sqlValues = "" Then
                            _sqlValues = RealValue
                        Else
                            _sqlValues = _sqlValues & "," & RealValue
                        End If
                    End If
                End If
            End If
        Next

        dt.Dispose()

        ' Example: schema order ID ("idy", sequence S), Code, Name gives insert into
        ' T(ID,Code,Name) values (S.NEXTVAL,ParameterHead+Code,ParameterHead+Name), with
        ' parameters Code and Name in that order.
        Dim SqlStr1 As String = "insert into " & TableName & "(" & _sqlColumns & ") values (" & _sqlValues & ")"

        Try
            _dbComm.CommandText = SqlStr1
            _dbComm.ExecuteNonQuery()

            ' CURRVAL is read in a second statement after the insert. The result is written into
            ' the control and also appended, unquoted, to the returned condition.
            If _InnerQueryID <> "" Then
                SqlStr1 = "Select " & ModularService.GetDefineDF(_GID, _InnerQueryID) & ".CURRVAL as aa from " & TableName & " Where rownum=1"
                Dim dr As OleDbDataReader = db.GetDataReader(SqlStr1)
                ' If no row comes back, the control keeps its value and the returned condition
                ' lacks the sequence key.
                If dr.Read Then
                    tbWc = CType(FieldValues.FindControl(_InnerQueryID), Belneren.Web.UI.WebControls.iWebControl)
                    If Not tbWc Is Nothing Then
                        tbWc.iValue = dr.GetValue(0)
                    End If
                    If _sqlWhere = "" Then
                        _sqlWhere = _sqlWhere & _InnerQueryID & "=" & dr.GetValue(0)
                    Else
                        _sqlWhere = _sqlWhere & " and " & _InnerQueryID & "=" & dr.GetValue(0)
                    End If

                End If

                dr.Close()
            End If

            ' Reached only when the insert and any CURRVAL read have both succeeded.
            BaseDataProcess.SetReadOnly(parameterHash) '设置主键为只读.

            Return _sqlWhere

        Catch oleEx As OleDbException
            ' Native error 1 becomes the RecordExists message, with the original as inner
            ' exception. An exception thrown inside this Catch is not caught by the Catch ex
            ' below, so it is not logged.
            If oleEx.Errors.Count > 0 AndAlso oleEx.Errors(0).NativeError = 1 Then
                Throw New Exception(Utility.iMessage.GetString("RecordExists"), oleEx)
            Else
                Throw oleEx
            End If
        Catch ex As Exception
            ' Exceptions that are not OleDbException are logged and rethrown with the SQL text. By
            ' this point that text may be the CURRVAL query rather than the insert.
            Utility.iMessage.ErrMsgLog(ex.Message)
            Throw New Exception("Sql:" & SqlStr1 & "<br />Err:" & ex.Message, ex)
        Finally
            ' Runs on every way out of the Try, so the command and provider are released after
            ' success and after each rethrow.
            _dbComm.Dispose()
            db.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates the row identified by the key controls. Each found, writable, non-autoincrement
    ''' non-key column is SET from its control, and the key controls form the WHERE condition and
    ''' are locked. Columns with no control on the page keep their stored values.
    ''' </summary>
    Public Overrides Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)
        Dim TableName As String = ModularService.GetTableName(_GID)

        Dim tbWc As Belneren.Web.UI.WebControls.iWebControl
        Dim ColumnVal As Object
        Dim _sqlUpdate As String
        Dim _WhereClauseFromTable As String


        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()
        ' Key parameters are held here and appended after the SET ones, because the WHERE
        ' placeholders come last in the statement text.
        Dim _keyParams As New ArrayList

        Dim parameterHash As New Hashtable   '用来保存主键控件的hash表.

        Dim Col As DataColumn
        For Each Col In dt.Columns
            Dim ColName As String = Col.ColumnName
            Dim is_primary_key As Boolean = False
            Dim ColIsAutoIncrem As Boolean = Col.AutoIncrement
            Dim ColIsReadOnly As Boolean = Col.ReadOnly

            '判断是否为主键.

            Dim ColKey As DataColumn
            For Each ColKey In dt.PrimaryKey
                If ColName = ColKey.ColumnName Then
                    is_primary_key = True
                    Exit For
                End If
            Next


            tbWc = CType(FieldValues.FindControl(ColName), Belneren.Web.UI.WebControls.iWebControl)

            ' Here the provider is released with Disconnect before throwing, because the
            ' Try/Finally below has not started.
            If is_primary_key And tbWc Is Nothing Then '主键却不在页面上.
                dt.Dispose()
                db.Disconnect()
                Throw New Exception(ColName & " is primary key ,but can't be found in page.Please check  whether " & ColName & " is added at page.")
            End If

            If Not tbWc Is Nothing Then

                ColumnVal = tbWc.iValue

                ' An empty or Nothing control value becomes a typed value. Numeric columns get
                ' DBNull when the column allows nulls, otherwise Int32 0. DateTime gets DBNull.
                ' Any other type gets a single space, not an empty string. Example: an empty Int32
                ' column that disallows nulls sends 0.
                If ColumnVal Is Nothing Or ColumnVal = "" Then
                    Select Case Col.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            If Col.AllowDBNull Then
                                ColumnVal = Convert.DBNull
                            Else
                                ColumnVal = Convert.ToInt32(0)
                            End If

                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If Col.AllowDBNull Then
                                ColumnVal = Convert.DBNull
                            Else
                                ColumnVal = Convert.ToInt32(0)
                            End If

                        ' This branch runs only for empty values, so a DateTime column always ends
                        ' up as DBNull here, even when the column does not allow nulls.
                        Case "System.DateTime"
                            If ColumnVal = "" Then
                                ColumnVal = Convert.DBNull
                            End If
                        Case Else
                            ColumnVal = " "

                    End Select

                End If

                '形成写update语句方式
                If is_primary_key = False Then
                    ' Key columns go to the WHERE clause. Autoincrement and read-only columns go
                    ' to neither list and get no parameter.
                    If ColIsAutoIncrem = False And ColIsReadOnly = False Then
                        If _sqlUpdate = "" Then
                            _sqlUpdate = ColName & "=" & DbSelector.ParameterHead & ColName
                        Else
                            _sqlUpdate = _sqlUpdate & "," & ColName & "=" & DbSelector.ParameterHead & ColName
                        End If

                    End If
                Else
                    '如果表单里有主键字段,在processrequest事件修改了主键的值.设置主键为只读.
                    tbWc.ReadOnly = True

                    ' The key control is locked before the update runs, so it stays read-only even
                    ' if the statement fails.
                    If _WhereClauseFromTable = "" Then
                        _WhereClauseFromTable = ColName & "=" & DbSelector.ParameterHead & ColName
                    Else
                        _WhereClauseFromTable = _WhereClauseFromTable & " and " & ColName & "=" & DbSelector.ParameterHead & ColName
                    End If

                End If

                ' Every found column gets a parameter object, but only keys and writable non-key
                ' columns are kept. Read-only or autoincrement non-keys are dropped, so the count
                ' matches the placeholders.
                Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, ColumnVal)
                If is_primary_key Then
                    _keyParams.Add(_dbPa)
                ElseIf ColIsAutoIncrem = False And ColIsReadOnly = False Then
                    _dbComm.Parameters.Add(_dbPa)
                End If

            End If
        Next
        ' Keys are appended last, in schema order, which is the same order as the WHERE
        ' placeholders.
        For Each _kp As OleDbParameter In _keyParams
            _dbComm.Parameters.Add(_kp)
        Next
        dt.Dispose()

        ' Example: writable Name and Qty with key ID give update T set
        ' Name=ParameterHead+Name,Qty=ParameterHead+Qty where ID=ParameterHead+ID, bound as Name,
        ' Qty, ID.
        Dim SqlStr1 As String = "update " & TableName & " set " & _sqlUpdate & " where " & _WhereClauseFromTable


        Try
            _dbComm.CommandText = SqlStr1
            ' The affected-row count is not checked, so a key that matches no row is not reported.
            _dbComm.ExecuteNonQuery()

        Catch oleEx As OleDbException
            Throw oleEx
        Finally
            _dbComm.Dispose()
            db.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Deletes the row whose key values are read from FieldValues by each key column's name; no web
    ''' controls are involved. A missing or empty value becomes 0 for numeric keys and a single
    ''' space for other types.
    ''' </summary>
    Public Overrides Sub db_Delete(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _GID As String)
        Dim TableName As String = ModularService.GetTableName(_GID)
        Dim delKey As String


        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()

        Dim ColKey As DataColumn
        ' A placeholder and a parameter are added once per key, both in PrimaryKey order, which
        ' keeps them aligned for positional binding.
        For Each ColKey In dt.PrimaryKey
            Dim ColName As String = ColKey.ColumnName
            If delKey = "" Then
                delKey = ColName & "=" & DbSelector.ParameterHead & ColName
            Else
                delKey = delKey & " and " & ColName & "=" & DbSelector.ParameterHead & ColName
            End If


            ' NameValueCollection.Item returns Nothing for an absent key, and the test below
            ' treats that the same as an empty value.
            Dim ColumnVal As Object = FieldValues.Item(ColName)

            If ColumnVal Is Nothing Or ColumnVal = "" Then
                Select Case ColKey.DataType.ToString
                    Case "System.Decimal", "System.Double", "System.Single"
                        ColumnVal = 0
                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                        ColumnVal = 0
                    Case Else
                        ColumnVal = " "
                End Select
            End If

            Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, ColumnVal)
            _dbComm.Parameters.Add(_dbPa)

        Next

        dt.Dispose()

        ' Example: keys A and B give delete from T where A=ParameterHead+A and B=ParameterHead+B.
        Dim SqlStr As String = "delete from " & TableName & " where " & delKey

        Try
            _dbComm.CommandText = SqlStr
            _dbComm.ExecuteNonQuery()
        Catch ex As Exception
            ' Rethrown as a new Exception that carries only the message and the SQL text; the
            ' original exception is not attached.
            Throw New Exception(ex.Message + vbCrLf + SqlStr)
        Finally
            _dbComm.Dispose()
            db.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one row from the controls in an iPanel and returns the key values it wrote, column
    ''' name to value, for non-sequence keys whose control was not empty. Unlike the Table overload,
    ''' it builds no WHERE text and does not read CURRVAL back, so a sequence key's new value is
    ''' neither returned nor shown in its control.
    ''' </summary>
    Public Overrides Function db_Insert(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection

        Dim TableName As String = ModularService.GetTableName(_GID)

        Dim tbWc As Belneren.Web.UI.WebControls.iWebControl

        Dim _retColl As New Specialized.NameValueCollection

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()
        Dim _InnerQueryID As String
        Dim RealValue As Object
        Dim ColumnType As String
        Dim ApplyIDI As Boolean
        Dim _sqlColumns As String
        Dim _sqlValues As String

        ' Here only keys that were actually written (non-empty and not "idy") are added, and they
        ' are locked only after a successful insert.
        Dim parameterHash As New Hashtable    '用来保存主键控件的hash表.

        Dim Col As DataColumn
        For Each Col In dt.Columns
            Dim ColName As String = Col.ColumnName
            Dim is_primary_key As Boolean = False
            Dim ColIsReadOnly As Boolean = Col.ReadOnly

            '判断字段是否为主键.

            Dim ColKey As DataColumn
            For Each ColKey In dt.PrimaryKey
                If ColName = ColKey.ColumnName Then
                    is_primary_key = True
                    Exit For
                End If
            Next

            ' The lookup is by exact column name inside the panel, and the cast rules are the same
            ' as in the Table overload.
            tbWc = CType(FieldValues.FindControl(ColName), Belneren.Web.UI.WebControls.iWebControl)

            ' The schema table and the provider are released before throwing, because the
            ' Try/Finally is not yet in force.
            If is_primary_key And tbWc Is Nothing Then '主键却不在页面上.
                dt.Dispose()
                db.Disconnect()
                Throw New Exception(ColName & " is primary key ,but can't be found in page.Please check  whether " & ColName & " is added at page.")
            End If

            If Not tbWc Is Nothing Then

                Try
                    ColumnType = ModularService.GetFieldTypeA(_GID, ColName)
                Catch ex As Exception
                    ColumnType = ""
                End Try

                ApplyIDI = Col.AutoIncrement
                If ColumnType = "idy" Then  '从序号获取.
                    ' Sequence columns get the NEXTVAL text, which goes unquoted into VALUES and
                    ' is never bound as a parameter.
                    RealValue = ModularService.GetDefineDF(_GID, ColName) & ".NEXTVAL"
                    ApplyIDI = True
                Else
                    ApplyIDI = False
                End If
                '取表单值
                If ApplyIDI Then
                    _InnerQueryID = ColName
                End If

                ' Ordinary columns with blank controls are left out of the insert; blank sequence
                ' columns still get NEXTVAL in the Else branch.
                If tbWc.iValue <> "" Then
                    If ColumnType <> "idy" Then
                        RealValue = tbWc.iValue
                    End If

                    If RealValue Is Nothing Or RealValue = "" Then
                        Select Case Col.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single"
                                RealValue = 0
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                RealValue = 0
                            Case Else
                                RealValue = " "
                        End Select

                    End If

                    '组写insert语句
                    If Not ApplyIDI And Not ColIsReadOnly Then
                        ' For an ordinary column a placeholder is always added here; the sequence
                        ' case is handled only in the ElseIf below.
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If

                        If _sqlValues = "" Then
                            _sqlValues = DbSelector.ParameterHead & ColName
                        Else
                            _sqlValues = _sqlValues & "," & DbSelector.ParameterHead & ColName
                        End If
                    ElseIf ApplyIDI And Not ColIsReadOnly Then

                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If

                        If _sqlValues = "" Then
                            _sqlValues = RealValue
                        Else
                            _sqlValues = _sqlValues & "," & RealValue
                        End If
                    End If

                    If is_primary_key And Not ApplyIDI Then

                        ' The returned value is the control's iValue as entered on the form, for
                        ' example Code mapped to A1, not a converted number.
                        _retColl.Add(ColName, RealValue)
                        parameterHash.Item(ColName) = tbWc      '要保存的所有主键.

                    End If

                    '组写Parameters
                    If Not ColumnType = "idy" And Not ColIsReadOnly Then
                        ' Added under the same condition as the placeholder above, so parameter
                        ' order follows the column list.
                        Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, RealValue)
                        _dbComm.Parameters.Add(_dbPa)
                    End If
                Else
                    If ApplyIDI And Not ColIsReadOnly Then
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If

                        If _sqlValues = "" Then
                            _sqlValues = RealValue
                        Else
                            _sqlValues = _sqlValues & "," & RealValue
                        End If
                    End If
                End If
            End If
        Next

        dt.Dispose()

        Dim SqlStr1 As String = "insert into " & TableName & "(" & _sqlColumns & ") values (" & _sqlValues & ")"

        Try
            _dbComm.CommandText = SqlStr1
            _dbComm.ExecuteNonQuery()

            ' Keys are locked only once ExecuteNonQuery has returned without error.
            BaseDataProcess.SetReadOnly(parameterHash) '设置主键为只读.

        Catch sqlEx As OleDbException

            ' Here native error 2627 becomes RecordExists; the Table overload checks 1.
            If sqlEx.Errors.Count > 0 AndAlso sqlEx.Errors(0).NativeError = 2627 Then
                ' The new exception carries only the message text; the OleDbException is not
                ' attached as inner.
                Throw New Exception(Utility.iMessage.GetString("RecordExists"))
            Else
                Throw sqlEx
            End If


        Finally
            _dbComm.Dispose()
            db.Dispose()
        End Try

        ' Reached only when no exception escaped. The collection is empty when no non-sequence key
        ' was written.
        Return _retColl

    End Function

    ''' <summary>
    ''' Performs the same update as the Table overload, and also returns each key column's value as
    ''' used in the WHERE clause (name to value), so a caller can keep the row's current key.
    ''' </summary>
    Public Overrides Function db_Update(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection

        Dim TableName As String = ModularService.GetTableName(_GID)

        Dim tbWc As Belneren.Web.UI.WebControls.iWebControl
        Dim ColumnVal As Object
        Dim _sqlUpdate As String
        Dim _WhereClauseFromTable As String

        Dim _retColl As New Specialized.NameValueCollection

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()
        Dim _keyParams As New ArrayList

        Dim Col As DataColumn
        For Each Col In dt.Columns
            Dim ColName As String = Col.ColumnName
            Dim is_primary_key As Boolean = False
            Dim ColIsAutoIncrem As Boolean = Col.AutoIncrement
            Dim ColIsReadOnly As Boolean = Col.ReadOnly
            '判断是否为主键.

            Dim ColKey As DataColumn
            For Each ColKey In dt.PrimaryKey
                If ColName = ColKey.ColumnName Then
                    is_primary_key = True
                    Exit For
                End If
            Next

            ' The lookup is by exact column name inside the panel; a key column whose control is
            ' missing aborts below.
            tbWc = CType(FieldValues.FindControl(ColName), Belneren.Web.UI.WebControls.iWebControl)

            If is_primary_key And tbWc Is Nothing Then '主键却不在页面上.
                dt.Dispose()
                ' The provider is disconnected before throwing, because the Try/Finally has not
                ' been entered.
                db.Disconnect()
                Throw New Exception(ColName & " is primary key ,but can't be found in page.Please check  whether " & ColName & " is added at page.")
            End If


            If Not tbWc Is Nothing Then

                ColumnVal = tbWc.iValue

                ' The empty-value rules match the Table overload: numeric columns get DBNull or
                ' Int32 0 depending on AllowDBNull, DateTime gets DBNull, and other types get a
                ' single space.
                If ColumnVal Is Nothing Or ColumnVal = "" Then
                    Select Case Col.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            If Col.AllowDBNull Then
                                ColumnVal = Convert.DBNull
                            Else
                                ColumnVal = Convert.ToInt32(0)
                            End If

                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If Col.AllowDBNull Then
                                ColumnVal = Convert.DBNull
                            Else
                                ColumnVal = Convert.ToInt32(0)
                            End If

                        Case "System.DateTime"
                            If ColumnVal = "" Then
                                ColumnVal = Convert.DBNull
                            End If
                        Case Else
                            ColumnVal = " "
                    End Select

                End If

                '形成写update语句方式
                If is_primary_key = False Then
                    ' Only writable, non-autoincrement non-key columns reach the SET list; key
                    ' columns go to WHERE instead.
                    If ColIsAutoIncrem = False And ColIsReadOnly = False Then
                        If _sqlUpdate = "" Then
                            _sqlUpdate = ColName & "=" & DbSelector.ParameterHead & ColName
                        Else
                            _sqlUpdate = _sqlUpdate & "," & ColName & "=" & DbSelector.ParameterHead & ColName
                        End If
                    End If
                Else
                    ' Keys are joined with " and " in schema order, the same order their
                    ' parameters are appended after the loop.
                    If _WhereClauseFromTable = "" Then
                        _WhereClauseFromTable = ColName & "=" & DbSelector.ParameterHead & ColName
                    Else
                        _WhereClauseFromTable = _WhereClauseFromTable & " and " & ColName & "=" & DbSelector.ParameterHead & ColName
                    End If

                    '如果表单里有主键字段,在processrequest事件修改了主键的值.将新的主键值保存到session
                    _retColl.Add(ColName, ColumnVal)
                    tbWc.ReadOnly = True '锁定修改过后的主键不可修改.

                End If

                ' Key parameters are deferred and non-key ones kept only if writable, matching the
                ' placeholders in the text.
                Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, ColumnVal)
                If is_primary_key Then
                    _keyParams.Add(_dbPa)
                ElseIf ColIsAutoIncrem = False And ColIsReadOnly = False Then
                    _dbComm.Parameters.Add(_dbPa)
                End If
            End If
        Next
        ' Key parameters go last so they bind to the WHERE placeholders, which follow the SET
        ' list.
        For Each _kp As OleDbParameter In _keyParams
            _dbComm.Parameters.Add(_kp)
        Next

        dt.Dispose()

        Dim SqlStr1 As String = "update " & TableName & " set " & _sqlUpdate & " where " & _WhereClauseFromTable

        Try
            _dbComm.CommandText = SqlStr1
            ' The affected-row count is ignored; a key that matches no row raises no error.
            _dbComm.ExecuteNonQuery()

        Catch oleEx As OleDbException
            Throw oleEx
        Finally
            _dbComm.Dispose()
            db.Dispose()
        End Try

        ' Returned after the Finally has released the command and the provider.
        Return _retColl
    End Function


    ''' <summary>
    ''' Loads one row by its key. The key values come URL-decoded from _KeyValues, each result
    ''' column with a same-named control is copied into it, and key controls are locked while all
    ''' others are made editable. Returns a three-element array: [0] holds the key values used, [1]
    ''' the values shown in the controls (DBNull shown as empty text), and [2] stays Nothing.
    ''' </summary>
    Public Overrides Function db_Query(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As System.Collections.Specialized.NameValueCollection()
        Dim TableName As String = ModularService.GetTableName(_GID)

        Dim _Value As Object

        Dim tbWc As Belneren.Web.UI.WebControls.iWebControl

        Dim _sqlWConds As String
        Dim _retColl As New Specialized.NameValueCollection
        Dim _retColl2 As New Specialized.NameValueCollection     '多加返回前台控件最新值.

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()
        Dim _PrimaryKeyList As New ArrayList        '返回到前台的控件，不允许修改.
        Dim _dr As System.Data.IDataReader

        Dim Col As DataColumn
        For Each Col In dt.Columns
            Dim ColName As String = Col.ColumnName
            Dim is_primary_key As Boolean = False

            '判断字段是否为主键，若不是，跳过这个字段，因为一个SQL已经存在一个主键或一组主键了.

            Dim ColKey As DataColumn
            For Each ColKey In dt.PrimaryKey
                If ColName = ColKey.ColumnName Then
                    is_primary_key = True
                    Exit For
                End If
            Next

            ' Non-key columns add nothing here. The WHERE clause gets one placeholder per key in
            ' schema order, for example ID=ParameterHead+ID and Line=ParameterHead+Line.
            If is_primary_key Then
                '主键
                _Value = System.Web.HttpUtility.UrlDecode(_KeyValues(ColName))
                If _sqlWConds = "" Then
                    _sqlWConds = ColName & "=" & DbSelector.ParameterHead & ColName
                Else
                    _sqlWConds = _sqlWConds & " and " & ColName & "=" & DbSelector.ParameterHead & ColName
                End If

                Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, _Value)
                _dbComm.Parameters.Add(_dbPa)
                '将主键值保存到返回数组
                _retColl.Add(ColName, _Value)
                _PrimaryKeyList.Add(ColName)    '收集主键列表.
            End If

        Next

        dt.Dispose()

        ' Select * returns every column, so controls are matched by the reader's field names, not
        ' by the schema loop above.
        Dim _sql As String = "Select * from " & TableName & " where " & _sqlWConds

        Try
            _dbComm.CommandText = _sql
            _dr = _dbComm.ExecuteReader()

            ' Only the first row is read. If no row matches, no control changes and [1] comes back
            ' empty.
            If _dr.Read Then

                Dim fieldCount As Integer = _dr.FieldCount - 1
                Dim _colIndex As Integer

                For _colIndex = 0 To fieldCount
                    Dim lt As String = _dr.GetName(_colIndex)
                    tbWc = CType(FieldValues.FindControl(lt), Belneren.Web.UI.WebControls.iWebControl)
                    If Not tbWc Is Nothing Then
                        ' A DBNull field sets the control to an empty string so that no earlier
                        ' value stays visible.
                        If Not IsDBNull(_dr(_colIndex)) Then
                            tbWc.iValue = _dr(_colIndex)
                            _retColl2.Add(lt, _dr(_colIndex))
                        Else
                            tbWc.iValue = ""
                            _retColl2.Add(lt, "")
                        End If

                        ' ReadOnly is set to False for non-key columns, so this can unlock
                        ' controls that an earlier insert or update had locked.
                        tbWc.ReadOnly = _PrimaryKeyList.Contains(lt) '查询出来的主键。设置为只读.
                    End If
                Next
            End If

            ' Declared with upper bound 2, so the array has three elements; only the first two are
            ' filled.
            Dim _retArray(2) As Specialized.NameValueCollection
            _retArray(0) = New Specialized.NameValueCollection
            _retArray(0) = _retColl
            _retArray(1) = New Specialized.NameValueCollection
            _retArray(1) = _retColl2

            Return _retArray

        Catch ex As Exception
            ' Rethrown unchanged. The Finally closes the reader if ExecuteReader returned one,
            ' then releases the command and the provider.
            Throw ex
        Finally
            If Not _dr Is Nothing Then
                _dr.Close()
            End If
            _dbComm.Dispose()
            db.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the row whose key values are read from the key controls in the panel. A missing key
    ''' control aborts before any SQL runs, and empty values become 0 or a single space, as in the
    ''' collection-based delete.
    ''' </summary>
    Public Overrides Sub db_Delete(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String)
        Dim TableName As String = ModularService.GetTableName(_GID)


        Dim tbWc As Belneren.Web.UI.WebControls.iWebControl
        Dim delKey As String
        Dim ColVal As Object


        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim _dbComm As OleDbCommand = db.GetCommand()

        Dim ColKey As DataColumn
        For Each ColKey In dt.PrimaryKey
            Dim ColName As String = ColKey.ColumnName
            tbWc = CType(FieldValues.FindControl(ColName), Belneren.Web.UI.WebControls.iWebControl)

            ' The schema table, command and provider are released here, because the Try/Finally
            ' below has not started.
            If tbWc Is Nothing Then
                dt.Dispose()
                _dbComm.Dispose()
                db.Dispose()
                Throw New Exception(ColName & " is primary key ,but can't be found in page.Please check  whether " & ColName & " is added at page.")
            Else
                If delKey = "" Then
                    delKey = ColName & "=" & DbSelector.ParameterHead & ColName
                Else
                    delKey = delKey & " and " & ColName & "=" & DbSelector.ParameterHead & ColName
                End If

                ' A Nothing value counts as empty, because Visual Basic compares Nothing equal to
                ' an empty string.
                ColVal = tbWc.iValue
                If ColVal Is Nothing Or ColVal = "" Then
                    Select Case ColKey.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            ColVal = 0
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            ColVal = 0
                        Case Else
                            ColVal = " "
                    End Select
                End If

                ' One parameter per key in PrimaryKey order, matching the order of the
                ' placeholders in delKey.
                Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, ColVal)
                _dbComm.Parameters.Add(_dbPa)

            End If
        Next

        dt.Dispose()


        Dim SqlStr As String = "delete from " & TableName & " where " & delKey

        Try
            _dbComm.CommandText = SqlStr
            _dbComm.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        Finally
            _dbComm.Dispose()
            db.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Inserts one row from name/value pairs. A schema column is written when the collection has a
    ''' key with the same name, ignoring case, and the column is neither read-only nor
    ''' autoincrement; all other keys are ignored. Returns True whenever no exception is thrown.
    ''' </summary>
    Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
        Dim ColVal As Object

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)

        Dim _cmd As System.Data.IDbCommand = _dbCommand

        If _cmd Is Nothing Then
            ' Only a command made here is bound to db.GetConnection; a passed command keeps the
            ' connection it already has.
            _cmd = db.GetCommand()

            _cmd.Connection = db.GetConnection
        End If

        ' The connection is opened only when it is Closed; any other state is left as found.
        If _cmd.Connection.State = ConnectionState.Closed Then
            _cmd.Connection.Open()
        End If

        Dim incColumn, incTbCol As Boolean
        Dim _sqlColumns, _sqlValues As String

        incTbCol = False '判断是否包含在数据库字段中.
        incColumn = False
        _sqlColumns = ""
        _sqlValues = ""

        Dim ColName As String
        Dim pkCol As String = ""

        '找主键列.

        Dim Col As DataColumn
        For Each Col In dt.Columns
            '初始化.

            incTbCol = False
            ' Both flags are reset for each column so that a match from the previous column does
            ' not carry over.
            incColumn = False

            Dim ColIsReadOnly As Boolean = Col.ReadOnly
            Dim ColIsAutoIncrem As Boolean = Col.AutoIncrement

            If ColIsAutoIncrem Then pkCol = Col.ColumnName

            ' Names are compared with LCase on both sides, so a key custname matches the column
            ' CustName.
            Dim _enum As IEnumerator = FieldsAndValues.AllKeys.GetEnumerator()
            While _enum.MoveNext
                ColName = _enum.Current
                If LCase(ColName) = LCase(Col.ColumnName) Then
                    incTbCol = True
                    Exit While
                End If
            End While

            If incTbCol And Not ColIsReadOnly And Not ColIsAutoIncrem Then '包含在表中,不是只读字段,不是自增字段.

                '判断是否主键.
                Dim ColKey As DataColumn
                For Each ColKey In dt.PrimaryKey
                    If Col.ColumnName.ToUpper() = ColKey.ColumnName.ToUpper() Then
                        incColumn = True
                        Exit For
                    End If
                Next

                If _sqlColumns = "" Then
                    _sqlColumns = _sqlColumns & Col.ColumnName
                Else
                    _sqlColumns = _sqlColumns & "," & Col.ColumnName
                End If

                If _sqlValues = "" Then
                    _sqlValues = _sqlValues & DbSelector.ParameterHead & Col.ColumnName
                Else
                    _sqlValues = _sqlValues & "," & DbSelector.ParameterHead & Col.ColumnName
                End If

                ' A NameValueCollection built with the default comparer looks keys up ignoring
                ' case, so the value is found under the column's own spelling.
                ColVal = FieldsAndValues.Item(Col.ColumnName)

                ' Numeric columns are converted before binding. An empty or Nothing value becomes
                ' Int32 0 (never DBNull here), Decimal/Double/Single text goes through
                ' Convert.ToDecimal, and integer text goes through Convert.ToInt64; other types
                ' are bound as the raw string. Example: "42" for an Int16 column binds Int64 42.
                Select Case Col.DataType.ToString
                    Case "System.Decimal", "System.Double", "System.Single"
                        If ColVal = "" Then
                            ColVal = Convert.ToInt32(0)
                        Else
                            ColVal = Convert.ToDecimal(ColVal)
                        End If

                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                        If ColVal = "" Then
                            ColVal = Convert.ToInt32(0)

                        Else
                            ' On a FormatException the schema table is released, the command is
                            ' disposed or cleared depending on who owns it, and the provider is
                            ' disconnected before rethrowing, because the Try below has not
                            ' started.
                            Try
                                ColVal = Convert.ToInt64(ColVal)
                            Catch ex As FormatException
                                dt.Dispose()
                                If _dbCommand Is Nothing Then
                                    _cmd.Dispose()
                                Else
                                    _cmd.Parameters.Clear()
                                End If
                                db.Disconnect()
                                Throw
                            End Try
                        End If
                End Select
                ' Added in the same pass as its placeholder, so parameters follow the column order
                ' of the statement.
                Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & Col.ColumnName, ColVal)
                _cmd.Parameters.Add(_dbPa)
            End If
        Next

        dt.Dispose()

        ' Example: pairs name=Ann and age=30 against columns ID (autoincrement), Name and Age
        ' (Int32) give insert into T(Name,Age) values (ParameterHead+Name,ParameterHead+Age),
        ' bound with "Ann" and Int64 30.
        Dim SqlStr1 As String = "insert into " & TableName & "(" & _sqlColumns & ") values (" & _sqlValues & ")"

        Try
            _cmd.CommandText = SqlStr1
            _cmd.ExecuteNonQuery()

        Catch SqlEx As SqlClient.SqlException
            Throw SqlEx
        Finally
            ' A caller's command is not disposed; its parameters are cleared so it can carry the
            ' next statement.
            If _dbCommand Is Nothing Then
                _cmd.Dispose()
            Else
                _cmd.Parameters.Clear()
            End If
            db.Disconnect()

            FieldsAndValues = Nothing
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Key columns in the collection go to WHERE, even when read-only or autoincrement. Other
    ''' writable columns go to SET. Parameters follow the statement: SET ones first, then keys.
    ''' </summary>
    Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
        ' Holds the converted value of the current column, as a string, number or DBNull.
        Dim ColVal As Object

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)

        ' Decided before dbCommand is reassigned, so the Finally can tell whether this method
        ' created the command.
        Dim _ownsCmd As Boolean = dbCommand Is Nothing
        Dim _keyParams As New ArrayList
        If dbCommand Is Nothing Then
            dbCommand = db.GetCommand()
            ' Only a command made here is bound to db.GetConnection; a passed command keeps its
            ' own connection.
            dbCommand.Connection = db.GetConnection()
        End If



        Dim incColumn, incTbCol As Boolean

        Dim _sqlUpdate, _WhereClauseFromTable As String
        incTbCol = False '判断是否包含在数据库字段中.
        incColumn = False '判断是否主键.
        _sqlUpdate = ""
        _WhereClauseFromTable = ""

        Dim ColName As String

        '取主键列.

        Dim Col As DataColumn
        For Each Col In dt.Columns
            incTbCol = False
            incColumn = False

            Dim ColIsReadOnly As Boolean = Col.ReadOnly
            Dim ColIsAutoIncrem As Boolean = Col.AutoIncrement

            ' Names are matched ignoring case through LCase, as in NV_Insert.
            Dim _enum As IEnumerator = FieldsAndValues.AllKeys.GetEnumerator()
            While _enum.MoveNext
                ColName = _enum.Current
                If LCase(ColName) = LCase(Col.ColumnName) Then
                    incTbCol = True
                    Exit While
                End If
            End While

            If incTbCol Then


                '判断是否主键.
                Dim ColKey As DataColumn
                ' Key membership is tested with ToUpper on both names, so it ignores case too.
                For Each ColKey In dt.PrimaryKey
                    If Col.ColumnName.ToUpper() = ColKey.ColumnName.ToUpper() Then
                        incColumn = True
                        Exit For
                    End If
                Next

                If incColumn Or (Not ColIsReadOnly And Not ColIsAutoIncrem) Then


                    If incColumn Then
                        If _WhereClauseFromTable = "" Then
                            _WhereClauseFromTable = _WhereClauseFromTable & Col.ColumnName & "=" & DbSelector.ParameterHead & Col.ColumnName
                        Else
                            _WhereClauseFromTable = _WhereClauseFromTable & " and " & Col.ColumnName & "=" & DbSelector.ParameterHead & Col.ColumnName
                        End If
                    Else
                        If Not ColIsReadOnly And Not ColIsAutoIncrem Then

                            If _sqlUpdate = "" Then
                                _sqlUpdate = _sqlUpdate & Col.ColumnName & "=" & DbSelector.ParameterHead & Col.ColumnName
                            Else
                                _sqlUpdate = _sqlUpdate & "," & Col.ColumnName & "=" & DbSelector.ParameterHead & Col.ColumnName
                            End If


                        End If

                    End If

                    ' The empty-value rules differ from NV_Insert: numeric columns get DBNull when
                    ' the column allows nulls, otherwise Int32 0, and DateTime gets DBNull. Key
                    ' columns are converted by the same rules.
                    ColVal = FieldsAndValues.Item(Col.ColumnName)

                    Select Case Col.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            If ColVal = "" Then
                                If Col.AllowDBNull Then
                                    ColVal = Convert.DBNull
                                Else
                                    ColVal = Convert.ToInt32(0)
                                End If

                            Else
                                ColVal = Convert.ToDecimal(ColVal)
                            End If

                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If ColVal = "" Then
                                If Col.AllowDBNull Then
                                    ColVal = Convert.DBNull
                                Else
                                    ColVal = Convert.ToInt32(0)
                                End If

                            Else
                                ' Non-empty integer text becomes Int64, and text that is not a
                                ' number throws FormatException before the Try, so the cleanup in
                                ' the Finally does not run for it.
                                ColVal = Convert.ToInt64(ColVal)
                            End If
                        Case "System.DateTime"
                            If ColVal = "" Then
                                ColVal = Convert.DBNull
                            End If
                    End Select

                    Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & Col.ColumnName, ColVal)
                    If incColumn Then
                        _keyParams.Add(_dbPa)
                    Else
                        dbCommand.Parameters.Add(_dbPa)
                    End If

                End If
            End If

        Next
        ' Key parameters are appended after the SET ones, matching the order of the statement
        ' text.
        For Each _kp As OleDbParameter In _keyParams
            dbCommand.Parameters.Add(_kp)
        Next
        dt.Dispose()

        ' Example: pairs ID=5 and Name=Ann with Int32 key ID give update T set
        ' Name=ParameterHead+Name where ID=ParameterHead+ID, bound as "Ann" then Int64 5.
        Dim SqlStr1 As String = "update " & TableName & " set " & _sqlUpdate & " where " & _WhereClauseFromTable


        Try
            If dbCommand.Connection.State = ConnectionState.Closed Then
                dbCommand.Connection.Open()
            End If
            ' If there are no SET columns, nothing runs but the method still returns True, so a
            ' collection holding only key values changes nothing.
            If Trim(_sqlUpdate) <> "" Then
                dbCommand.CommandText = SqlStr1
                dbCommand.ExecuteNonQuery()
            End If
        Catch SqlEx As SqlClient.SqlException
            Throw SqlEx
        Finally
            ' A command made here is disposed. A passed dbCommand only has its parameters
            ' cleared, as in the other NV_ overloads.
            If _ownsCmd Then
                dbCommand.Dispose()
            Else
                dbCommand.Parameters.Clear()
            End If
            db.Disconnect()

            FieldsAndValues = Nothing
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Updates the rows matched by WhereKeysAndValues, whose entries need not be key columns. Each
    ''' entry that names a schema column becomes an equality test, and its value is bound exactly as
    ''' given, without conversion. FieldsAndValues supplies the SET list under the same rules as the
    ''' other NV_Update, except that key columns present in it are SET as well. SET parameters come
    ''' first, then WHERE parameters, matching the statement order.
    ''' </summary>
    Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
        Dim ColVal As Object

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)

        Dim _cmd As System.Data.IDbCommand = _dbCommand
        If _cmd Is Nothing Then
            _cmd = db.GetCommand()
            _cmd.Connection = db.GetConnection()
        End If



        Dim incColumn, incTbCol As Boolean

        Dim _sqlUpdate, _WhereClauseFromTable As String
        incTbCol = False '判断是否包含在数据库字段中.
        incColumn = False '判断是否主键.
        _sqlUpdate = ""
        _WhereClauseFromTable = ""


        Dim key As String
        Dim _whereParams As New ArrayList
        For Each key In WhereKeysAndValues.AllKeys
            ' Entries whose names are not schema columns (IndexOf gives -1) are dropped and never
            ' reach the SQL. The WHERE text uses the caller's spelling of the name.
            If dt.Columns.IndexOf(key) > -1 Then
                If Not _WhereClauseFromTable = "" Then
                    _WhereClauseFromTable = _WhereClauseFromTable & " and "
                End If
                _WhereClauseFromTable = _WhereClauseFromTable & key & "=" & DbSelector.ParameterHead & key
                ' The WHERE value stays the collection's string. Unlike the SET values, it is
                ' never turned into a number or DBNull.
                Dim _dbPa1 As New OleDbParameter(DbSelector.ParameterHead & key, WhereKeysAndValues(key))
                _whereParams.Add(_dbPa1)
            End If

        Next


        Dim ColName As String

        Dim Col As DataColumn
        For Each Col In dt.Columns
            incTbCol = False
            incColumn = False

            Dim ColIsReadOnly As Boolean = Col.ReadOnly
            Dim ColIsAutoIncrem As Boolean = Col.AutoIncrement

            Dim _enum As IEnumerator = FieldsAndValues.AllKeys.GetEnumerator()
            While _enum.MoveNext
                ColName = _enum.Current
                If LCase(ColName) = LCase(Col.ColumnName) Then
                    incTbCol = True
                    Exit While
                End If
            End While

            ' Any writable, non-autoincrement column present in FieldsAndValues is SET, whether or
            ' not it is a key.
            If incTbCol And Not ColIsReadOnly And Not ColIsAutoIncrem Then
                If _sqlUpdate = "" Then
                    _sqlUpdate = _sqlUpdate & Col.ColumnName & "=" & DbSelector.ParameterHead & Col.ColumnName
                Else
                    _sqlUpdate = _sqlUpdate & "," & Col.ColumnName & "=" & DbSelector.ParameterHead & Col.ColumnName
                End If

                ColVal = FieldsAndValues.Item(Col.ColumnName)

                ' Conversion follows the other NV_Update: an empty numeric value becomes DBNull or
                ' Int32 0 depending on AllowDBNull, an empty DateTime becomes DBNull, and
                ' non-empty numbers become Decimal or Int64.
                Select Case Col.DataType.ToString
                    Case "System.Decimal", "System.Double", "System.Single"
                        If ColVal = "" Then
                            If Col.AllowDBNull Then
                                ColVal = Convert.DBNull
                            Else
                                ColVal = Convert.ToInt32(0)
                            End If

                        Else
                            ColVal = Convert.ToDecimal(ColVal)
                        End If

                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                        If ColVal = "" Then
                            If Col.AllowDBNull Then
                                ColVal = Convert.DBNull
                            Else
                                ColVal = Convert.ToInt32(0)
                            End If

                        Else
                            ColVal = Convert.ToInt64(ColVal)
                        End If
                    Case "System.DateTime"
                        If ColVal = "" Then
                            ColVal = Convert.DBNull
                        End If
                End Select

                Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & Col.ColumnName, ColVal)
                _cmd.Parameters.Add(_dbPa)

            End If

        Next
        ' The WHERE parameters were built first but are appended last, so they follow the SET ones
        ' as the text requires.
        For Each _wp As OleDbParameter In _whereParams
            _cmd.Parameters.Add(_wp)
        Next
        dt.Dispose()

        Dim SqlStr1 As String = "update " & TableName & " set " & _sqlUpdate & " where " & _WhereClauseFromTable


        Try
            If _cmd.Connection.State = ConnectionState.Closed Then
                _cmd.Connection.Open()
            End If
            ' With an empty SET list nothing runs, and True is still returned.
            If Trim(_sqlUpdate) <> "" Then
                _cmd.CommandText = SqlStr1
                _cmd.ExecuteNonQuery()
            End If
        Catch SqlEx As SqlClient.SqlException
            Throw SqlEx
        Finally
            ' A command made here is disposed; a passed one only has its parameters cleared.
            If _dbCommand Is Nothing Then
                _cmd.Dispose()
            Else
                _cmd.Parameters.Clear()
            End If
            db.Disconnect()

            FieldsAndValues = Nothing
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Saves every row of FieldValues into the table inside one transaction. Each row runs a delete
    ''' by its key columns followed by an insert, so an existing row is replaced and a new one is
    ''' added. Only columns present in both the database schema and FieldValues are used. A failure
    ''' while saving the rows rolls them all back and rethrows only the message. Returns an empty
    ''' string.
    ''' </summary>
    Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, Optional ByVal _TableName As String = "") As String

        Dim tmp_dt As New System.Data.DataTable
        ' Works on a copy, so AcceptChanges below does not change the caller's table.
        tmp_dt = FieldValues.Copy()
        Dim TableName As String
        Dim skey, InsertColName As String
        Dim values As Object
        ' An empty _TableName means the target table is the one named by FieldValues.TableName.
        If _TableName = "" Then
            TableName = tmp_dt.TableName
        Else
            TableName = _TableName
        End If
        Dim datatype As String

        Dim dt As New System.Data.DataTable
        Dim _db_dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)

        ' dt becomes the schema cut down to the columns that FieldValues also has. Its order, not
        ' FieldValues' order, sets the column and parameter order of every statement.
        dt = _db_dt.Copy()

        For Each Column As System.Data.DataColumn In _db_dt.Columns
            If tmp_dt.Columns.IndexOf(Column.ColumnName) < 0 Then
                dt.Columns.Remove(Column.ColumnName)
            End If
        Next
        ' AcceptChanges removes rows marked Deleted and makes every other row Unchanged, so each
        ' remaining row is saved whatever its earlier state.
        tmp_dt.AcceptChanges()
        dt.AcceptChanges()

        _db_dt.Dispose()
        Dim _dbComm As IDbCommand = db.GetCommand()
        ' The connection is opened and a transaction begun before the loop; each row's statement
        ' runs on this one command under that transaction.
        db.GetConnection.Open()
        _dbComm.Connection = db.GetConnection

        Dim mytran As OleDbTransaction = db.GetConnection.BeginTransaction
        _dbComm.Transaction = mytran
        Dim incColumn, ColIsReadOnly, ColIsAutoIncrem As Boolean


        skey = ""
        Try
            For Each row As System.Data.DataRow In tmp_dt.Rows

                InsertColName = ""
                ' The same command is reused for every row, so the previous row's parameters must
                ' be cleared first.
                _dbComm.Parameters.Clear()
                Dim _keyCount As Integer = 0


                Dim _sqlColumns As String = ""
                Dim _sqlValues As String = ""
                Dim NewSql As String

                ' skey gathers " Where k=ParameterHead+k and " for each key column; the trailing
                ' "and " is trimmed after the column loop.
                skey = " Where "
                incColumn = False
                ColIsReadOnly = False
                ColIsAutoIncrem = False
                For Each col As System.Data.DataColumn In dt.Columns
                    incColumn = False
                    ColIsReadOnly = False
                    ColIsAutoIncrem = False

                    Dim ColName As String = col.ColumnName '不管是主键或非主键，都要抽出来.

                    ColIsReadOnly = col.ReadOnly
                    ColIsAutoIncrem = col.AutoIncrement
                    If ColIsAutoIncrem Then InsertColName = ColName

                    '判断是否为主键.

                    Dim ColKey As DataColumn
                    ' Key membership ignores case here, through ToLower.
                    For Each ColKey In dt.PrimaryKey
                        If ColName.ToLower() = ColKey.ColumnName.ToLower() Then
                            incColumn = True
                            skey = skey & ColName & "=" & DbSelector.ParameterHead & ColName & " and "
                            Exit For
                        End If
                    Next

                    ' Key columns that are read-only or autoincrement are not inserted. They still
                    ' get a parameter in the ElseIf below, so the delete can match on them. Key
                    ' parameters go to the front, in the order of the delete's placeholders.
                    If Not ColIsReadOnly And Not ColIsAutoIncrem Then
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If
                        If _sqlValues = "" Then
                            _sqlValues = DbSelector.ParameterHead & ColName
                        Else
                            _sqlValues = _sqlValues & "," & DbSelector.ParameterHead & ColName
                        End If
                        values = row.Item(ColName)
                        datatype = col.DataType.ToString()
                        Select Case datatype
                            Case "System.Decimal", "System.Double", "System.Single"


                                ' IsNumeric decides. Numeric text or a numeric object is
                                ' converted, and anything else (including DBNull or "") becomes
                                ' DBNull if the column allows nulls, otherwise Int32 0.
                                ' Non-numeric column types are bound as the row's own value.
                                If Not IsNumeric(values) Then
                                    If (col.AllowDBNull) Then
                                        values = Convert.DBNull
                                    Else
                                        values = Convert.ToInt32(0)
                                    End If
                                Else
                                    values = Convert.ToDecimal(values)
                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"


                                If Not IsNumeric(values) Then
                                    If (col.AllowDBNull) Then
                                        values = Convert.DBNull
                                    Else
                                        values = Convert.ToInt32(0)
                                    End If

                                Else
                                    values = Convert.ToInt64(values)
                                End If

                        End Select

                        Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, values)
                        _dbComm.Parameters.Add(_dbPa)
                        If incColumn Then
                            ' A writable key is bound twice: once appended for the insert, and
                            ' once placed at position _keyCount for the delete. Example: key ID
                            ' plus column Name gives parameters ID, ID, Name for the text "Delete
                            ' ... Where ID=... ;insert into T(ID,Name) values (...)".
                            _dbComm.Parameters.Insert(_keyCount, New OleDbParameter(DbSelector.ParameterHead & ColName, values))
                            _keyCount += 1
                        End If

                    ElseIf incColumn Then
                        ' A read-only or autoincrement key takes the row's raw value, unconverted,
                        ' and is used by the delete only.
                        values = row.Item(ColName)
                        Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, values)
                        _dbComm.Parameters.Insert(_keyCount, _dbPa)
                        _keyCount += 1
                    End If
                Next
                ' Example: " Where A=ParameterHead+A and B=ParameterHead+B and " loses its last
                ' four characters, leaving one trailing space before ";" is added. With no key
                ' columns the delete is dropped and only the insert runs.
                If Not skey = " Where " Then
                    skey = Left(skey, Len(skey) - 4)
                    skey = "Delete From " & TableName & skey & ";"
                Else
                    skey = ""
                End If

                ' The delete and the insert share one command text separated by ";", so a single
                ' ExecuteNonQuery sends both.
                NewSql = skey & "insert into " & TableName & "(" & _sqlColumns & ") values (" & _sqlValues & ")"


                Try

                    _dbComm.CommandText = NewSql
                    _dbComm.ExecuteNonQuery()

                Catch SqlEx As OleDbException
                    ' Native error 2627 is reported as an existing record, with the table name.
                    If SqlEx.Errors.Count > 0 AndAlso SqlEx.Errors(0).NativeError = 2627 Then
                        Throw New Exception("TableName:" & TableName & "      Record has already Existed")
                    Else
                        Throw New Exception("Sql:" & NewSql & "<br />Err:" & SqlEx.Message)
                    End If
                End Try

            Next
            ' Commit runs once, after every row has succeeded.
            mytran.Commit()

        Catch ex As Exception
            mytran.Rollback()
            ' The rollback undoes all rows saved so far, and the rethrown exception keeps only the
            ' message.
            Throw New Exception(ex.Message)

        Finally
            _dbComm.Dispose()
            tmp_dt.Dispose()
            dt.Dispose()
            db.Disconnect()
        End Try
        Return ""

    End Function

    '子表的插入操作
    Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, ByVal _dbCommand As System.Data.IDbCommand, Optional ByVal _TableName As String = "") As String
        '_TableName 会有从代码传递过来的,也会有从页面按钮传递过来的.
        '一般情况下,按钮方式是不应该从Form做数据操作的,如果用户传递进来的FieldValues数据格式没有定义,那将无法保存数据,原因是
        '不知道FieldValues里的表名是什么.
        '这个函数是从datagrid里抽出所有记录保存到指定的表,给前台传进来的表格数据一个特定的表名只能用作临时数据.绝不能
        'datagrid点了"保存"按钮，但帖到了另外的表格里.

        Dim tmp_dt As New System.Data.DataTable
        ' Performs the same delete-then-insert per row as the overload above, but on the caller's
        ' command when one is given. This method begins, commits and rolls back no transaction of
        ' its own.
        tmp_dt = FieldValues.Copy()

        Dim TableName As String
        Dim skey As String
        Dim Values As Object
        If _TableName = "" Then
            TableName = tmp_dt.TableName
        Else
            TableName = _TableName
        End If
        Dim datatype As String

        Dim dt As New System.Data.DataTable
        Dim _db_dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)

        ' The schema copy is trimmed to the columns FieldValues also has, and its order drives the
        ' SQL text and the parameter order.
        dt = _db_dt.Copy()

        For Each Column As System.Data.DataColumn In _db_dt.Columns
            If tmp_dt.Columns.IndexOf(Column.ColumnName) < 0 Then
                dt.Columns.Remove(Column.ColumnName)
            End If
        Next
        ' Rows marked Deleted are removed from the copy and every other row is treated the same
        ' way.
        tmp_dt.AcceptChanges()
        dt.AcceptChanges()

        _db_dt.Dispose()

        ' A command is created and bound to db.GetConnection only when none is passed.
        Dim _dbComm As System.Data.IDbCommand = _dbCommand
        If _dbComm Is Nothing Then
            _dbComm = db.GetCommand()
            _dbComm.Connection = db.GetConnection
        End If

        ' The connection is opened only when it is Closed.
        If _dbComm.Connection.State = ConnectionState.Closed Then
            _dbComm.Connection.Open()
        End If


        Dim incColumn, ColIsReadOnly, ColIsAutoIncrem As Boolean

        skey = ""
        Try


            For Each row As System.Data.DataRow In tmp_dt.Rows

                Dim _InsertColName As String = ""
                ' Each row starts with an empty parameter list on the shared command.
                _dbComm.Parameters.Clear()
                Dim _keyCount As Integer = 0

                Dim _sqlColumns As String = ""
                Dim _sqlValues As String = ""
                Dim NewSql As String

                skey = " Where "

                incColumn = False
                ColIsReadOnly = False
                ColIsAutoIncrem = False

                For Each col As System.Data.DataColumn In dt.Columns
                    incColumn = False
                    ColIsReadOnly = False
                    ColIsAutoIncrem = False

                    Dim ColName As String = col.ColumnName '不管是主键或非主键，都要抽出来.

                    ColIsReadOnly = col.ReadOnly
                    ColIsAutoIncrem = col.AutoIncrement
                    If ColIsAutoIncrem Then _InsertColName = ColName

                    '判断是否为主键.

                    Dim ColKey As DataColumn
                    For Each ColKey In dt.PrimaryKey
                        If ColName.ToLower() = ColKey.ColumnName.ToLower() Then
                            incColumn = True
                            ' Key names are compared ignoring case, and each key adds
                            ' "k=ParameterHead+k and " to the delete condition.
                            skey = skey & ColName & "=" & DbSelector.ParameterHead & ColName & " and "
                            Exit For
                        End If
                    Next

                    If Not ColIsReadOnly And Not ColIsAutoIncrem Then
                        If _sqlColumns = "" Then
                            _sqlColumns = ColName
                        Else
                            _sqlColumns = _sqlColumns & "," & ColName
                        End If
                        If _sqlValues = "" Then
                            _sqlValues = DbSelector.ParameterHead & ColName
                        Else
                            _sqlValues = _sqlValues & "," & DbSelector.ParameterHead & ColName
                        End If
                        Values = row.Item(ColName)
                        datatype = col.DataType.ToString()
                        Select Case datatype
                            Case "System.Decimal", "System.Double", "System.Single"


                                ' The same IsNumeric rule applies: non-numeric values become
                                ' DBNull if the column allows nulls, otherwise Int32 0.
                                If Not IsNumeric(Values) Then
                                    If (col.AllowDBNull) Then
                                        Values = Convert.DBNull
                                    Else
                                        Values = Convert.ToInt32(0)
                                    End If
                                Else
                                    Values = Convert.ToDecimal(Values)
                                End If
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"


                                If Not IsNumeric(Values) Then
                                    If (col.AllowDBNull) Then
                                        Values = Convert.DBNull
                                    Else
                                        Values = Convert.ToInt32(0)
                                    End If

                                Else
                                    Values = Convert.ToInt64(Values)
                                End If

                        End Select

                        Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, Values)

                        _dbComm.Parameters.Add(_dbPa)
                        If incColumn Then
                            ' Writable keys are bound once for the insert and once, at the front,
                            ' for the delete; the front positions follow the delete's placeholder
                            ' order.
                            _dbComm.Parameters.Insert(_keyCount, New OleDbParameter(DbSelector.ParameterHead & ColName, Values))
                            _keyCount += 1
                        End If

                    ElseIf incColumn Then
                        Values = row.Item(ColName)
                        Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColName, Values)
                        ' Read-only or autoincrement keys are bound only for the delete, using the
                        ' row's raw value.
                        _dbComm.Parameters.Insert(_keyCount, _dbPa)
                        _keyCount += 1
                    End If
                Next
                If Not skey = " Where " Then
                    ' The trailing "and " is removed, and with no key columns the delete is
                    ' omitted.
                    skey = Left(skey, Len(skey) - 4)
                    skey = "Delete From " & TableName & skey & ";"
                Else
                    skey = ""
                End If

                NewSql = skey & "insert into " & TableName & "(" & _sqlColumns & ") values (" & _sqlValues & ")"

                Try

                    _dbComm.CommandText = NewSql
                    _dbComm.ExecuteNonQuery()

                Catch SqlEx As OleDbException
                    If SqlEx.Errors.Count > 0 AndAlso SqlEx.Errors(0).NativeError = 2627 Then
                        Throw New Exception("TableName:" & TableName & "      Record has already Existed")
                    Else
                        Throw New Exception("Sql:" & NewSql & "<br />Err:" & SqlEx.Message)
                    End If
                End Try

            Next

        Catch ex As Exception

            ' Only the message is kept, and this method does no rollback.
            Throw New Exception(ex.Message)

        Finally
            ' A passed command is cleared, not disposed; a command made here is disposed.
            If _dbCommand Is Nothing Then
                _dbComm.Dispose()
            Else
                _dbCommand.Parameters.Clear()
            End If
            tmp_dt.Dispose()
            dt.Dispose()
            db.Disconnect()
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Deletes the rows matched by those entries of WhereKeysAndValues whose names are key columns,
    ''' ignoring case; all other entries are ignored. Returns False without running anything when no
    ''' entry names a key column, and True after a delete runs. Example: id=7 against Int32 key ID
    ''' gives delete from T Where id=ParameterHead+id, bound with Int64 7.
    ''' </summary>
    Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
        Dim ColVal As Object

        Dim dt As System.Data.DataTable = db.GetDataTableSchemaOnly(TableName)

        Dim _cmd As System.Data.IDbCommand = _dbCommand
        If _cmd Is Nothing Then
            _cmd = db.GetCommand()
            _cmd.Connection = db.GetConnection
        End If

        Dim _WhereClauseFromTable As String


        _WhereClauseFromTable = ""


        Dim key As String


        For Each key In WhereKeysAndValues.AllKeys

            For Each ColKey As DataColumn In dt.PrimaryKey

                ' The WHERE text uses the caller's spelling of the name and the parameter uses the
                ' column's spelling; binding is by position, so the two need not match.
                If LCase(key) = LCase(ColKey.ColumnName) Then


                    If Not _WhereClauseFromTable = "" Then
                        _WhereClauseFromTable = _WhereClauseFromTable & " and "
                    End If

                    _WhereClauseFromTable = _WhereClauseFromTable & key & "=" & DbSelector.ParameterHead & key

                    ' An empty numeric key becomes Int32 0, otherwise Decimal or Int64; keys of
                    ' other types are bound as the collection's string.
                    ColVal = WhereKeysAndValues.Item(ColKey.ColumnName)

                    Select Case ColKey.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            If ColVal = "" Then
                                ColVal = Convert.ToInt32(0)
                            Else
                                ColVal = Convert.ToDecimal(ColVal)
                            End If

                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If ColVal = "" Then
                                ColVal = Convert.ToInt32(0)
                            Else
                                ColVal = Convert.ToInt64(ColVal)
                            End If
                    End Select

                    Dim _dbPa As New OleDbParameter(DbSelector.ParameterHead & ColKey.ColumnName, ColVal)
                    _cmd.Parameters.Add(_dbPa)
                End If
            Next

        Next

        dt.Dispose()
        WhereKeysAndValues = Nothing


        Dim SqlStr1 As String = ""


        ' An empty condition means no key was supplied, and the method returns False instead of
        ' running a delete with no WHERE clause.
        If Not _WhereClauseFromTable = "" Then


            SqlStr1 = "delete from " & TableName & " Where " & _WhereClauseFromTable

            Try
                If _cmd.Connection.State = ConnectionState.Closed Then
                    _cmd.Connection.Open()
                End If
                _cmd.CommandText = SqlStr1
                _cmd.ExecuteNonQuery()

            Catch SqlEx As SqlClient.SqlException

                If SqlEx.Number = 2627 Then
                    Throw New Exception(Utility.iMessage.GetString("RecordExists"))

                Else
                    Throw New Exception("Sql:" & SqlStr1 & "<br />Err:" & SqlEx.Message)
                End If
            Finally
                If _dbCommand Is Nothing Then
                    _cmd.Dispose()
                Else
                    _cmd.Parameters.Clear()
                End If
                db.Disconnect()

            End Try

            Return True
        Else
            ' The same cleanup as in the Finally above, done here because that Try is not entered
            ' on this path.
            If _dbCommand Is Nothing Then
                _cmd.Dispose()
            Else
                _cmd.Parameters.Clear()
            End If
            db.Disconnect()
            Return False
        End If


    End Function

    ''' <summary>
    ''' Calls DB_Behavior with "bd", then the key-based NV_Delete, then DB_Behavior with "ad", all
    ''' with the same collection and command. An exception from the delete skips the "ad" call.
    ''' NV_Delete sets only its own ByVal copy of the collection to Nothing, so "ad" still receives
    ''' the collection.
    ''' </summary>
    Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean


        DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "bd")
        Dim _ret As Boolean = NV_Delete(WhereKeysAndValues, TableName, dbCommand)
        DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "ad")
        Return _ret

    End Function

    ''' <summary>
    ''' Calls DB_Behavior with "bi", then the schema-driven NV_Insert, then DB_Behavior with "ai",
    ''' on the same collection and command. When "ai" runs, the inner insert has already called
    ''' db.Disconnect, and an exception from the insert skips "ai".
    ''' </summary>
    Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

        DB_Behavior(dbCommand, FieldsAndValues, _GID, "bi")
        Dim _ret As Boolean = NV_Insert(FieldsAndValues, TableName, dbCommand)
        DB_Behavior(dbCommand, FieldsAndValues, _GID, "ai")
        Return _ret
    End Function

    Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean


        ' "bu" runs before the update and "au" after it; an exception from the update skips "au".
        DB_Behavior(dbCommand, FieldsAndValues, _GID, "bu")
        ' Binds to the NV_Update overload taking (collection, table name, command), whose Finally
        ' only clears a passed dbCommand's parameters. The "au" call then receives that same reference.
        Dim _ret As Boolean = NV_Update(FieldsAndValues, TableName, dbCommand)
        DB_Behavior(dbCommand, FieldsAndValues, _GID, "au")
        Return _ret
    End Function

End Class

End Namespace
