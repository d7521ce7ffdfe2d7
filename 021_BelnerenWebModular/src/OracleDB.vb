' Maps a page's input controls onto one Oracle table row and runs insert, update, query and delete
' statements for it. Each method gets a database object from DbSelector and resolves the table
' name from _GID through ModularService. It then loads the table's schema with no rows to learn
' its columns, key columns, types, and read-only or auto-increment flags. Columns are matched to
' controls by name through FindControl, and their values are bound as :p<column> parameters on a
' single command. Fields of type idy are written as <sequence>.NEXTVAL text inside the statement
' and read back through CURRVAL after an insert. Every method disposes its command and database
' object in a Finally block around execution.
Imports System.Web.UI.WebControls
Imports System
Imports System.Web.UI
Imports System.Web
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Data
Imports Belneren.Web.Message
Imports System.Data
Imports System.Data.OracleClient
Imports System.Collections.Specialized


Partial Public Class OracleDB
    Inherits ModularDB

    ''' <summary>
    ''' Inserts one row from the controls in FieldValues and returns a WHERE-style key string for
    ''' it, such as ID=5 and CODE='A''B'. The string is built from the supplied key values plus any
    ''' sequence value read back after the insert. Each primary key column must have a matching
    ''' control, or the method throws before any SQL runs.
    ''' </summary>
    Public Overrides Function db_Insert(ByVal FieldValues As Table, ByVal _GID As String) As String
        Dim AutoID, PKValue, ProcID, fields, valueList As String
        Dim FieldValue As Object
        Dim ReadOnly1, IsAuto, IsGenID As Boolean
        Dim mcc As iWebControl

        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)
        ' Only the schema is loaded, because the loop needs column names, types, ReadOnly flags
        ' and the PrimaryKey array, not data.
        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim pkcolname As String
        Dim mcmd As OracleCommand = mdb.GetCommand
        Dim pkid As New Hashtable
        ' One pass over every table column; a column with no control of the same name on the page
        ' is skipped and is not written.
        For Each dc As DataColumn In dt.Columns
            pkcolname = dc.ColumnName
            ' IsAuto is set here only when the column belongs to the table's primary key.
            IsAuto = False
            ReadOnly1 = dc.ReadOnly
            For Each keydc As DataColumn In dt.PrimaryKey
                If pkcolname = keydc.ColumnName Then
                    IsAuto = True
                    Exit For
                End If
            Next
            mcc = FieldValues.FindControl(pkcolname)
            ' A key column without a page control stops the call here. dt and mdb are disposed
            ' first, because the Try and Finally further down have not started yet.
            If IsAuto And mcc Is Nothing Then
                dt.Dispose()
                mdb.Dispose()
                Throw New Exception(pkcolname + " is primary key ,but can't be found in page.Please check  whether " + pkcolname + " is added at page.")
            End If
            If Not mcc Is Nothing Then
                ' Key controls are collected by column name and handed to SetReadOnly after a
                ' successful insert.
                If IsAuto Then pkid(pkcolname) = mcc
                Try
                    ' Any failure to look up the field type is treated as an ordinary field with
                    ' an empty type.
                    ProcID = ModularService.GetFieldTypeA(_GID, pkcolname)
                Catch ex As Exception
                    ProcID = ""
                End Try

                ' For an idy field the value becomes the text <sequence>.NEXTVAL, with the
                ' sequence name taken from GetDefineDF. This text is spliced into the SQL rather
                ' than bound, so Oracle draws the next number during the insert.
                If ProcID = "idy" Then
                    FieldValue = ModularService.GetDefineDF(_GID, pkcolname) + ".NEXTVAL"
                    IsGenID = True
                Else
                    IsGenID = False
                End If
                ' Only the last idy column met in the loop is remembered for the CURRVAL
                ' read-back.
                If IsGenID Then AutoID = pkcolname
                '如果有值可插入
                If mcc.iValue <> "" Then
                    If ProcID <> "idy" Then
                        FieldValue = mcc.iValue
                    End If
                    ' Sequence fields get an empty type name so their NEXTVAL text skips
                    ' conversion. Other values are converted from the control's string to the
                    ' column's type: "30" for an Int32 column becomes Int64 30, and "2.5" for a
                    ' Double column becomes Decimal 2.5.
                    Dim dtdname = If(ProcID = "idy", "", dc.DataType.ToString)
                    ' A conversion failure, such as "abc" for a numeric column, disposes the
                    ' schema, command and database object. It then rethrows the original exception
                    ' unwrapped, because the SQL Try below has not begun.
                    Try
                    Select Case dtdname
                        Case "System.Decimal", "System.Single", "System.Double"
                            If FieldValue = "" Then FieldValue = Convert.ToInt32(0) Else FieldValue = Convert.ToDecimal(FieldValue)
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If FieldValue = "" Then FieldValue = Convert.ToInt32(0) Else FieldValue = Convert.ToInt64(FieldValue)
                        Case "System.DateTime"
                            If FieldValue <> "" Then FieldValue = Convert.ToDateTime(FieldValue)
                    End Select
                    Catch
                        dt.Dispose()
                        mcmd.Dispose()
                        mdb.Dispose()
                        Throw
                    End Try
                    ' A writable ordinary column adds its name to the column list and a :p<column>
                    ' placeholder to the values list. A read-only column is still bound as a
                    ' parameter below but is never named in the SQL.
                    If Not IsGenID And Not ReadOnly1 Then
                        If fields = "" Then
                            fields = pkcolname
                        Else
                            fields = fields + "," + pkcolname
                        End If
                        If valueList = "" Then
                            If ProcID = "idy" Then
                                valueList = FieldValue
                            Else
                                valueList = ":p" + pkcolname
                            End If
                        Else
                            If ProcID = "idy" Then
                                valueList = valueList + "," + FieldValue
                            Else
                                valueList = valueList + ",:p" + pkcolname
                            End If
                        End If
                    ElseIf IsGenID And Not ReadOnly1 Then
                        If fields = "" Then
                            fields = pkcolname
                        Else
                            fields = fields + "," + pkcolname
                        End If
                        If valueList = "" Then
                            valueList = FieldValue
                        Else
                            valueList = valueList + "," + FieldValue
                        End If
                    End If
                    ' Supplied key values build the returned key string. Numeric types are written
                    ' bare (ID=5); everything else goes in single quotes with embedded quotes
                    ' doubled (CODE='A''B'). Parts are joined by and.
                    If IsAuto And Not IsGenID Then
                        If PKValue = "" Then
                            Select Case dc.DataType.ToString
                                Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    PKValue = pkcolname & "=" & FieldValue
                                Case Else
                                    PKValue = pkcolname + "='" + CStr(FieldValue).Replace("'", "''") + "'"
                            End Select
                        Else
                            Select Case dc.DataType.ToString
                                Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    PKValue = PKValue & " and " & pkcolname & "=" & FieldValue
                                Case Else
                                    PKValue = PKValue + " and " + pkcolname + "='" + CStr(FieldValue).Replace("'", "''") + "'"
                            End Select

                        End If

                    End If
                    ' The parameter name matches the :p<column> placeholder; sequence fields have
                    ' no placeholder and so get no parameter.
                    If ProcID <> "idy" Then
                        Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
                        mcmd.Parameters.Add(p)
                    End If

                ElseIf IsGenID And Not ReadOnly1 Then
                    If fields = "" Then
                        fields = pkcolname
                    Else
                        fields = fields + "," + pkcolname
                    End If
                    If valueList = "" Then
                        valueList = FieldValue
                    Else
                        valueList = valueList + "," + FieldValue
                    End If

                End If
            End If
        Next
        dt.Dispose()
        ' Example: columns ID (sequence), NAME and AGE give insert into T(ID,NAME,AGE) values
        ' (SEQ_A.NEXTVAL,:pNAME,:pAGE).
        Dim sql As String = "insert into " + TableName + "(" + fields + ") values (" + valueList + ")"
        Try

            mcmd.CommandText = sql
            mcmd.ExecuteNonQuery()
            ' CURRVAL returns the value this session's last NEXTVAL produced, so this read-back
            ' depends on GetDataReader using the session that ran the insert. Selecting from the
            ' table just inserted into with rownum=1 yields one row to carry the value.
            If AutoID <> "" Then
                sql = "Select " + ModularService.GetDefineDF(_GID, AutoID) + ".CURRVAL as aa from " + TableName + " Where rownum=1"
                Dim mdr As OracleDataReader = mdb.GetDataReader(sql)
                If mdr.Read Then

                    ' The generated number is written back to the sequence field's control and
                    ' appended to the key string unquoted, e.g. ID=42.
                    mcc = FieldValues.FindControl(AutoID)
                    mcc.iValue = mdr.GetValue(0)

                    If PKValue = "" Then
                        PKValue = PKValue + AutoID + "=" + CStr(mdr.GetValue(0))
                    Else
                        PKValue = PKValue + " and " + AutoID + "=" + CStr(mdr.GetValue(0))
                    End If
                End If
                mdr.Close()
            End If
            ' SetReadOnly is reached only after the insert and read-back succeed; on any failure
            ' it is not called.
            SetReadOnly(pkid)

        Catch ex As OracleException
            ' Oracle error 1 is a unique constraint violation. It is shown as the friendly message
            ' 0007, and the Oracle error is kept as the inner exception.
            If ex.Code = 1 Then
                Throw New Exception(iMessage.GetMessage("0007", ""), ex)
            End If
            ' Other Oracle errors and any other exception are rewrapped with the SQL text and an
            ' HTML <br> separator, keeping the original as the inner exception.
            Throw New Exception("Sql:" + sql + "<br>Err:" + ex.Message, ex)
        Catch ex As Exception
            Throw New Exception("Sql:" + sql + "<br>Err:" + ex.Message, ex)
        Finally
            ' The command and database object are disposed whether the insert succeeds or throws.
            mcmd.Dispose()
            mdb.Dispose()

        End Try
        ' PKValue is empty when no key column had a page value and no sequence value was read
        ' back.
        Return PKValue
    End Function
    ''' <summary>
    ''' Updates the row identified by the key controls. Key columns form the WHERE clause, and every
    ''' other writable, non-auto-increment column matched to a control goes into the SET list. All
    ''' values are bound as :p&lt;column&gt; parameters.
    ''' </summary>
    Public Overrides Sub db_Update(ByVal FieldValues As Table, ByVal _GID As String)
        Dim pkcolname, AutoID, KeyWhere As String
        Dim FieldValue As Object
        Dim ReadOnly1, IsAuto, hasPK As Boolean
        Dim mcc As iWebControl
        Dim pkid As New Hashtable
        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)


        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim mcmd As OracleCommand = mdb.GetCommand


        For Each dc As DataColumn In dt.Columns
            pkcolname = dc.ColumnName
            hasPK = False
            ReadOnly1 = dc.ReadOnly
            For Each keydc As DataColumn In dt.PrimaryKey
                If pkcolname = keydc.ColumnName Then
                    hasPK = True
                    Exit For
                End If
            Next
            mcc = FieldValues.FindControl(pkcolname)

            If hasPK And mcc Is Nothing Then
                dt.Dispose()
                mdb.Disconnect()
                Throw New Exception(pkcolname + " is primary key ,but can't be found in page.Please check  whether " + pkcolname + " is added at page.")
            End If


            If Not mcc Is Nothing Then

                ' IsAuto here holds the column's AutoIncrement flag, not the primary-key test used
                ' in the insert methods.
                IsAuto = dc.AutoIncrement
                FieldValue = mcc.iValue
                ' Empty values are not skipped: numeric columns are set to 0 and all others to a
                ' single space. Clearing a field therefore overwrites the stored value. For
                ' example, an empty QTY (Int32) binds 0.
                If FieldValue Is Nothing Or FieldValue = "" Then

                    Select Case dc.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            FieldValue = 0
                        Case Else
                            FieldValue = " "
                    End Select

                End If

                ' Example: key ID plus NAME and QTY give update T set NAME=:pNAME,QTY=:pQTY where
                ' ID=:pID.
                If Not hasPK Then
                    If Not IsAuto And Not ReadOnly1 Then
                        If AutoID = "" Then
                            AutoID = pkcolname + "=:p" + pkcolname
                        Else
                            AutoID = AutoID + "," + pkcolname + "=:p" + pkcolname
                        End If
                    End If
                Else
                    ' Key controls are locked against editing as soon as they are read, before the
                    ' update runs.
                    mcc.ReadOnly = True
                    If KeyWhere = "" Then
                        KeyWhere = pkcolname + "=:p" + pkcolname
                    Else
                        KeyWhere = KeyWhere + " and " + pkcolname + "=:p" + pkcolname
                    End If

                End If
                ' A parameter is added for every matched column, keys included, so the WHERE
                ' placeholders are bound as well as the SET ones.
                Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
                mcmd.Parameters.Add(p)

            End If
        Next
        dt.Dispose()
        Dim sql As String = "update " + TableName + " set " + AutoID + " where " + KeyWhere
        Try

            mcmd.CommandText = sql
            mcmd.ExecuteNonQuery()

        Catch ex As OracleException
            ' Only Oracle errors are rewrapped with the SQL text, and the original error is not
            ' kept as inner exception; other exceptions pass through unchanged.
            Throw New Exception("Sql:" + sql + "<br>Err:" + ex.Message)
        Finally
            mcmd.Dispose()
            mdb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by key values taken from a name/value collection rather than from controls, so no
    ''' page panel is needed. Each primary key column is looked up by name and bound as
    ''' :p&lt;column&gt;.
    ''' </summary>
    Public Overrides Sub db_Delete(ByVal FieldValues As NameValueCollection, ByVal _GID As String)
        Dim pkcolname, IsAuto As String
        Dim FieldValue As Object
        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)


        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim mcmd As OracleCommand = mdb.GetCommand


        For Each dc As DataColumn In dt.PrimaryKey
            pkcolname = dc.ColumnName
            If IsAuto = "" Then
                IsAuto = pkcolname + "=:p" + pkcolname
            Else
                IsAuto = IsAuto + " and " + pkcolname + "=:p" + pkcolname
            End If
            ' A key absent from the collection yields Nothing. That value falls into the
            ' empty-value substitution below: 0 for numeric keys, a single space otherwise.
            FieldValue = FieldValues(pkcolname)

            If FieldValue Is Nothing Or FieldValue = "" Then

                Select Case dc.DataType.ToString
                    Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                        FieldValue = 0
                    Case Else
                        FieldValue = " "


                End Select

            End If

            Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
            mcmd.Parameters.Add(p)
        Next
        dt.Dispose()
        ' Example: keys ORG and ID give delete from T where ORG=:pORG and ID=:pID.
        Dim sql As String = "delete from " + TableName + " where " + IsAuto
        Try
            mcmd.CommandText = sql

            mcmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Any failure is rethrown as a new exception whose message is the error text, a line
            ' break, then the SQL.
            Throw New Exception(ex.Message + vbCrLf + sql)
        Finally
            mcmd.Dispose()
            mdb.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same insert procedure as the Table overload. Instead of a key string, it returns a
    ''' collection mapping column names to the supplied key values and any sequence value read back.
    ''' </summary>
    Public Overloads Overrides Function db_Insert(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
        Dim AutoID, ProcID, fields, valueList As String
        Dim FieldValue As Object
        Dim ReadOnly1, IsAuto, IsGenID As Boolean
        Dim rtnValues As New NameValueCollection
        Dim mcc As iWebControl
        Dim pkid As New Hashtable

        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)
        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim mcmd As OracleCommand = mdb.GetCommand
        Dim pkcolname As String
        For Each dc As DataColumn In dt.Columns
            pkcolname = dc.ColumnName
            IsAuto = False
            ReadOnly1 = dc.ReadOnly
            For Each keydc As DataColumn In dt.PrimaryKey
                If pkcolname = keydc.ColumnName Then
                    IsAuto = True
                    Exit For
                End If
            Next
            mcc = FieldValues.FindControl(pkcolname)
            If IsAuto And mcc Is Nothing Then
                dt.Dispose()
                mdb.Disconnect()
                Throw New Exception(pkcolname + " is primary key ,but can't be found in page.Please check  whether " + pkcolname + " is added at page.")
            End If
            If Not mcc Is Nothing Then
                Try
                    ProcID = ModularService.GetFieldTypeA(_GID, pkcolname)
                Catch ex As Exception
                    ProcID = ""
                End Try

                ' The AutoIncrement flag is overwritten on the next lines, so only an idy field
                ' type makes a column sequence-generated here.
                IsGenID = dc.AutoIncrement
                If ProcID = "idy" Then
                    FieldValue = ModularService.GetDefineDF(_GID, pkcolname) + ".NEXTVAL"
                    IsGenID = True
                Else
                    IsGenID = False
                End If
                If IsGenID Then AutoID = pkcolname
                If mcc.iValue <> "" Then
                    If ProcID <> "idy" Then
                        FieldValue = mcc.iValue
                    End If
                    Dim dtdname = If(ProcID = "idy", "", dc.DataType.ToString)
                    Try
                    Select Case dtdname
                        Case "System.Decimal", "System.Single", "System.Double"
                            If FieldValue = "" Then FieldValue = Convert.ToInt32(0) Else FieldValue = Convert.ToDecimal(FieldValue)
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If FieldValue = "" Then FieldValue = Convert.ToInt32(0) Else FieldValue = Convert.ToInt64(FieldValue)
                        Case "System.DateTime"
                            If FieldValue <> "" Then FieldValue = Convert.ToDateTime(FieldValue)
                    End Select
                    Catch
                        dt.Dispose()
                        mcmd.Dispose()
                        mdb.Dispose()
                        Throw
                    End Try
                    If Not IsGenID And Not ReadOnly1 Then
                        If fields = "" Then
                            fields = pkcolname
                        Else
                            fields = fields + "," + pkcolname
                        End If
                        If valueList = "" Then
                            valueList = ":p" + pkcolname
                        Else
                            valueList = valueList + ",:p" + pkcolname
                        End If
                    ElseIf IsGenID And Not ReadOnly1 Then
                        If fields = "" Then
                            fields = pkcolname
                        Else
                            fields = fields + "," + pkcolname
                        End If
                        If valueList = "" Then
                            valueList = FieldValue
                        Else
                            valueList = valueList + "," + FieldValue
                        End If
                    End If
                    ' Supplied key values are returned as strings of their converted form (e.g.
                    ' "30" stays "30") and queued for SetReadOnly. Sequence keys are added only
                    ' after the read-back.
                    If IsAuto And Not IsGenID Then
                        rtnValues.Add(pkcolname, CStr(FieldValue))
                        pkid(pkcolname) = mcc
                    End If
                    If ProcID <> "idy" Then
                        Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
                        mcmd.Parameters.Add(p)
                    End If

                ElseIf IsGenID And Not ReadOnly1 Then
                    If fields = "" Then
                        fields = pkcolname
                    Else
                        fields = fields + "," + pkcolname
                    End If
                    If valueList = "" Then
                        valueList = FieldValue
                    Else
                        valueList = valueList + "," + FieldValue
                    End If
                End If
            End If
        Next
        dt.Dispose()
        Dim sql As String = "insert into " + TableName + "(" + fields + ") values (" + valueList + ")"
        Try
            mcmd.CommandText = sql
            mcmd.ExecuteNonQuery()
            ' Read back as in the Table overload; the value is stored as a string in both the
            ' control and the returned collection under the sequence column's name.
            If AutoID <> "" Then
                sql = "Select " + ModularService.GetDefineDF(_GID, AutoID) + ".CURRVAL as aa from " + TableName + " Where rownum=1"
                Dim mdr As OracleDataReader = mdb.GetDataReader(sql)
                If mdr.Read Then
                    mcc = FieldValues.FindControl(AutoID)
                    mcc.iValue = CStr(mdr.GetValue(0))
                    rtnValues.Add(AutoID, CStr(mdr.GetValue(0)))
                End If
                mdr.Close()
            End If
            SetReadOnly(pkid)

        Catch ex As OracleException
            If ex.Code = 1 Then
                ' A unique-key violation becomes the 0007 message. Here neither rewrap keeps the
                ' Oracle error as inner exception, and non-Oracle exceptions are not caught.
                Throw New Exception(iMessage.GetMessage("0007", ""))
            End If
            Throw New Exception("Sql:" + sql + "<br>Err:" + ex.Message)
        Finally
            mcmd.Dispose()
            mdb.Dispose()
        End Try
        ' rtnValues is empty if no key value was supplied and no sequence value was read back.
        Return rtnValues
    End Function
    ''' <summary>
    ''' Builds and runs the same update as the Table overload. It also returns each key column's
    ''' value as bound after empty-value substitution, so an empty numeric key is returned as "0".
    ''' </summary>
    Public Overrides Function db_Update(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
        Dim pkcolname, AutoID, KeyWhere As String
        Dim FieldValue As Object
        Dim ReadOnly1, IsAuto, hasPK As Boolean
        Dim rtnValues As New NameValueCollection
        Dim mcc As iWebControl
        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)

        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim mcmd As OracleCommand = mdb.GetCommand

        For Each dc As DataColumn In dt.Columns
            pkcolname = dc.ColumnName
            hasPK = False
            ReadOnly1 = dc.ReadOnly
            For Each keydc As DataColumn In dt.PrimaryKey
                If pkcolname = keydc.ColumnName Then
                    hasPK = True
                    Exit For
                End If
            Next
            mcc = FieldValues.FindControl(pkcolname)

            If hasPK And mcc Is Nothing Then
                dt.Dispose()
                mdb.Disconnect()
                Throw New Exception(pkcolname + " is primary key ,but can't be found in page.Please check  whether " + pkcolname + " is added at page.")
            End If

            If Not mcc Is Nothing Then

                IsAuto = dc.AutoIncrement
                FieldValue = mcc.iValue
                If FieldValue Is Nothing Or FieldValue = "" Then

                    Select Case dc.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            FieldValue = 0
                        Case Else
                            FieldValue = " "
                    End Select

                End If

                If Not hasPK Then
                    If Not IsAuto And Not ReadOnly1 Then
                        If AutoID = "" Then
                            AutoID = pkcolname + "=:p" + pkcolname
                        Else
                            AutoID = AutoID + "," + pkcolname + "=:p" + pkcolname
                        End If
                    End If
                Else
                    If KeyWhere = "" Then
                        KeyWhere = pkcolname + "=:p" + pkcolname
                    Else
                        KeyWhere = KeyWhere + " and " + pkcolname + "=:p" + pkcolname
                    End If
                    rtnValues.Add(pkcolname, CStr(FieldValue))
                    mcc.ReadOnly = True
                End If
                Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
                mcmd.Parameters.Add(p)

            End If
        Next
        dt.Dispose()
        Dim sql As String = "update " + TableName + " set " + AutoID + " where " + KeyWhere
        Try
            mcmd.CommandText = sql
            mcmd.ExecuteNonQuery()

        Catch ex As OracleException
            Throw New Exception("Sql:" + sql + "<br>Err:" + ex.Message)
        Finally
            mcmd.Dispose()
            mdb.Dispose()
        End Try
        Return rtnValues
    End Function
    ''' <summary>
    ''' Loads one row by key and pushes its values into the matching controls. Key values come from
    ''' _KeyValues, not from the controls. The result holds the key values at index 0 and the loaded
    ''' column values at index 1.
    ''' </summary>
    Public Overrides Function db_Query(ByVal FieldValues As iPanel, ByVal _GID As String, ByVal _KeyValues As NameValueCollection) As NameValueCollection()
        Dim ValueList As NameValueCollection
        Dim pkcolname As String
        Dim FieldValue As Object
        Dim hasPK As Boolean
        Dim KeyList As New NameValueCollection
        ValueList = New NameValueCollection
        Dim KeyWhere As String
        Dim mcc As iWebControl
        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)

        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim mcmd As OracleCommand = mdb.GetCommand
        Dim pkList As New ArrayList
        Dim mdr As IDataReader
        Dim cnt, idx As Integer

        For Each dc As DataColumn In dt.Columns
            pkcolname = dc.ColumnName
            hasPK = False
            For Each keydc As DataColumn In dt.PrimaryKey
                If pkcolname = keydc.ColumnName Then
                    hasPK = True
                    Exit For
                End If
            Next
            If hasPK Then
                ' Keys arrive URL-encoded, so for example A%26B is bound as A&B and the decoded
                ' form is what KeyList returns.
                FieldValue = HttpUtility.UrlDecode(_KeyValues(pkcolname))
                If KeyWhere = "" Then
                    KeyWhere = pkcolname + "=:p" + pkcolname
                Else
                    KeyWhere = KeyWhere + " and " + pkcolname + "=:p" + pkcolname
                End If
                Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
                mcmd.Parameters.Add(p)
                KeyList.Add(pkcolname, CStr(FieldValue))
                pkList.Add(pkcolname)
            End If
        Next
        dt.Dispose()
        ' Every column is selected, and column names from the reader are matched to controls
        ' afterwards; only the first row is read.
        Dim sql As String = "Select * from " + TableName + " where " + KeyWhere
        Try
            mcmd.CommandText = sql
            mdr = mcmd.ExecuteReader()
            ' If no row matches, the controls keep their current values and ValueList is returned
            ' empty.
            If mdr.Read Then
                cnt = mdr.FieldCount - 1
                For idx = 0 To cnt
                    pkcolname = mdr.GetName(idx)
                    mcc = FieldValues.FindControl(pkcolname)
                    If Not mcc Is Nothing Then
                        ' Null columns set the control to an empty string. Other values go through
                        ' CStr, so numbers and dates take their default string form.
                        If Not IsDBNull(mdr(idx)) Then
                            mcc.iValue = CStr(mdr(idx))
                            ValueList.Add(pkcolname, CStr(mdr(idx)))
                        Else
                            mcc.iValue = ""
                            ValueList.Add(pkcolname, "")
                        End If
                        ' Key controls are made read-only and every other matched control is made
                        ' editable, which releases a lock set by an earlier call.
                        mcc.ReadOnly = pkList.Contains(pkcolname)
                    End If
                Next
            End If
            ' rtn(2) declares three elements, 0 to 2; only the first two are filled and index 2
            ' stays Nothing.
            Dim rtn(2) As NameValueCollection
            rtn(0) = New NameValueCollection
            rtn(0) = KeyList
            rtn(1) = New NameValueCollection
            rtn(1) = ValueList
            Return rtn
        Catch ex As OracleException
            ' Oracle errors carry the SQL text; other exceptions are rethrown as they are.
            Throw New Exception("SQL:" + sql + "<br>Err:" + ex.Message)
        Catch ex As Exception
            Throw ex
        Finally
            ' The reader is closed only if ExecuteReader returned one; the command and database
            ' object are disposed in every case.
            If Not mdr Is Nothing Then mdr.Close()
            mcmd.Dispose()
            mdb.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes the row whose key columns are read from controls on the panel, throwing if any key
    ''' control is missing. Empty key values get the same 0 or single-space substitution as the
    ''' NameValueCollection overload.
    ''' </summary>
    Public Overrides Sub db_Delete(ByVal FieldValues As iPanel, ByVal _GID As String)
        Dim pkcolname, IsAuto As String
        Dim FieldValue As Object
        Dim mcc As iWebControl
        Dim mdb As iMdb = DbSelector.GetDbClass()

        Dim TableName = ModularService.GetTableName(_GID)


        Dim dt As DataTable = mdb.GetDataTableSchemaOnly(TableName)
        Dim mcmd As OracleCommand = mdb.GetCommand


        For Each dc As DataColumn In dt.PrimaryKey
            pkcolname = dc.ColumnName
            mcc = FieldValues.FindControl(pkcolname)
            ' dt, mcmd and mdb are all disposed before the throw, because the Finally below is not
            ' yet active.
            If mcc Is Nothing Then
                dt.Dispose()
                mcmd.Dispose()
                mdb.Dispose()
                Throw New Exception(pkcolname + " is primary key ,but can't be found in page.Please check  whether " + pkcolname + " is added at page.")
            End If

            If IsAuto = "" Then
                IsAuto = pkcolname + "=:p" + pkcolname
            Else
                IsAuto = IsAuto + " and " + pkcolname + "=:p" + pkcolname
            End If

            FieldValue = mcc.iValue

            If FieldValue Is Nothing Or FieldValue = "" Then

                Select Case dc.DataType.ToString
                    Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                        FieldValue = 0
                    Case Else
                        FieldValue = " "
                End Select

            End If

            Dim p As New OracleParameter(":p" + pkcolname, FieldValue)
            mcmd.Parameters.Add(p)
        Next
        dt.Dispose()
        Dim sql As String
        Try
            ' Example: with key ID the statement is delete from T where ID=:pID, and :pID is bound
            ' to the control's string, e.g. "7", without conversion.
            sql = "delete from " + TableName + " where " + IsAuto
            mcmd.CommandText = sql
            mcmd.ExecuteNonQuery()

        Catch ex As OracleException
            ' Oracle errors carry the SQL text; others are rethrown unchanged.
            Throw New Exception("SQL:" + sql + "<br>Err:" + ex.Message)

        Catch ex As Exception
            Throw ex
        Finally
            mcmd.Dispose()
            mdb.Dispose()
        End Try
    End Sub

End Class
