' Maps web form controls, name/value collections and DataTable rows onto MySQL insert, update,
' delete and select statements for one table at a time. The table's columns, key, read-only and
' auto-increment flags come from a schema-only DataTable supplied by the data provider. Each
' method follows the same path: get a provider from DbSelector, resolve the table name, walk the
' schema columns to build column lists and ?Name placeholders with a matching MySqlParameter each,
' then run the text and release the command and provider. The form methods find one control per
' column by name and read or write its iValue. The NV and DB_SaveDataTable methods take values
' from collections or rows and can share a caller's command, clearing its parameters afterwards so
' the next call starts empty; the last three methods wrap NV calls in DB_Behavior hooks.
Imports Belneren.Web.Utility
Imports System.Data.SqlClient
Imports System.Web
Imports MySql.Data.MySqlClient

Namespace DataAccess
    ''' <summary>
    ''' Implements the BaseDataProcess operations with MySQL syntax: ?Name parameters, SELECT
    ''' LAST_INSERT_ID() for generated keys, and MySqlException numbers for rows that already exist.
    ''' </summary>
    Public Class iMySqlProcess
        Inherits BaseDataProcess

        ''' <summary>
        ''' Turns a value into text for the key condition that db_Insert returns. With unquoted
        ''' True, text that is numeric or parses as a Boolean is returned as is, so 12 gives 12 and
        ''' True gives True. Anything else, including non-numeric text asked for unquoted, is
        ''' escaped with MySqlHelper.EscapeString and wrapped in single quotes, so abc gives 'abc'.
        ''' value must not be Nothing, since ToString is called on it.
        ''' </summary>
        Private Shared Function ToSqlLiteral(ByVal value As Object, ByVal unquoted As Boolean) As String
            Dim s As String = value.ToString
            Dim b As Boolean
            If unquoted AndAlso (IsNumeric(s) OrElse Boolean.TryParse(s, b)) Then Return s
            Return "'" & MySqlHelper.EscapeString(s) & "'"
        End Function


        ''' <summary>
        ''' Inserts one row from the controls in a Table and returns a condition text naming that
        ''' row, such as Code='A1' and Seq=5, so the caller can select it again. Only columns whose
        ''' control has a non-empty iValue and that are neither read-only nor auto-increment go into
        ''' the insert, so blank columns take the database default. If the table has an
        ''' auto-increment column, its new value is read back, written into that column's control
        ''' and added to the condition.
        ''' </summary>
        Public Overrides Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String
            'this function use parameters in sql,so there is no risk to be attacked by sql injection.

            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            ' The module id is mapped to a table name, which is concatenated into the SQL as it
            ' stands; only values travel as parameters.
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            ' The schema gives the columns in table order, their types, ReadOnly and AutoIncrement
            ' flags and the PrimaryKey array, but no rows.
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim htb As New Hashtable
            Dim id As String
            Dim fn, ans, ans1, sqlstr As String
            ' One pass over the schema builds three lists in step: fn gets column names, ans the
            ' ?Name placeholders and mCmd one parameter per placeholder, so the Nth name,
            ' placeholder and parameter refer to the same column.
            For Each dc As DataColumn In Dt.Columns
                Dim v As Object
                Dim ColumnName As String = dc.ColumnName
                Dim IsPK As Boolean = False
                Dim RO As Boolean = dc.ReadOnly
                ' Tests the column against each key part until one matches, which also covers
                ' composite keys.
                For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                    Dim dcp As DataColumn = Dt.PrimaryKey(i)
                    If ColumnName = dcp.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                ' Controls are found by the exact column name, so each field on the page must
                ' carry the column's name as its id.
                Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(ColumnName), Belneren.Web.UI.WebControls.iWebControl)
                ' Every key column needs a control on the page, even an auto-increment one;
                ' otherwise the schema and provider are released and the method throws before any
                ' SQL runs.
                If IsPK And cont Is Nothing Then
                    Dt.Dispose()
                    dp.Dispose()
                    Throw New Exception(ColumnName & " is primary key ,but can't be found in page.Please check  whether " & ColumnName & " is added at page.")
                End If


                If Not cont Is Nothing Then
                    If IsPK Then
                        ' Key controls are collected before the empty-value and auto-increment
                        ' checks, so SetReadOnly later gets every key control found, including an
                        ' auto-increment one.
                        htb(ColumnName) = cont
                    End If
                    Dim AS_AUTO As Boolean = dc.AutoIncrement
                    ' Should several columns be auto-increment, the last one in table order is
                    ' used, because id is overwritten.
                    If AS_AUTO Then id = ColumnName

                    ' Empty input is left out of the insert rather than sent as an empty string.
                    ' Because of this test the empty branches below do not occur here; the numeric
                    ' cases turn text like 007 into the number 7, and text that is not a number
                    ' makes Convert throw a FormatException.
                    If Not AS_AUTO And Not RO And cont.iValue <> "" Then
                        v = cont.iValue
                        Select Case dc.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                        End Select

                        ' fn and ans start as Nothing, which VB's = treats as equal to an empty
                        ' string, so the first column is written without a leading comma.
                        If fn = "" Then fn = ColumnName Else fn &= "," & ColumnName
                        If ans = "" Then ans = "?" & ColumnName Else ans &= ",?" & ColumnName
                        ' Key values are also written into ans1 as literals, since ans1 is
                        ' returned as text. Numeric and Boolean key types use the unquoted form
                        ' and others are quoted and escaped: an Int32 key Seq with 5 adds Seq=5, a
                        ' String key Code with A1 adds Code='A1', and the parts are joined by and.
                        If IsPK Then
                            If ans1 = "" Then
                                Select Case dc.DataType.ToString
                                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean", "System.Decimal", "System.Double", "System.Single"
                                        ans1 = ColumnName & "=" & ToSqlLiteral(v, True)
                                    Case Else
                                        ans1 = ColumnName & "=" & ToSqlLiteral(v, False)
                                End Select

                            Else
                                Select Case dc.DataType.ToString
                                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean", "System.Decimal", "System.Double", "System.Single"
                                        ans1 = ans1 & " and " & ColumnName & "=" & ToSqlLiteral(v, True)
                                    Case Else
                                        ans1 = ans1 & " and " & ColumnName & "=" & ToSqlLiteral(v, False)
                                End Select
                            End If
                        End If

                        ' The parameter name matches the placeholder added to ans; its value is
                        ' the converted number, or the raw text for other types.
                        Dim pr As New MySqlParameter("?" & ColumnName, v)
                        mCmd.Parameters.Add(pr)
                    End If


                End If
            Next
            Dt.Dispose()

            ' Example: columns Id (auto), Code and Qty with inputs A1 and 3 give insert into
            ' T(Code,Qty) values (?Code,?Qty).
            sqlstr = "insert into " & TBNAME & "(" & fn & ") values (" & ans & ")"
            Try
                If id <> "" Then
                    ' Appending the select to the same text lets one ExecuteScalar both insert and
                    ' return the value LAST_INSERT_ID reports for this connection.
                    sqlstr &= ";SELECT LAST_INSERT_ID();"
                    Dim aid As Object = dp.ExecuteScalar(sqlstr)
                    ' The generated value is pushed back into the auto-increment column's control
                    ' so the page shows the new key, and it is added to ans1 without quotes.
                    Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(id), Belneren.Web.UI.WebControls.iWebControl)
                    cont.iValue = aid
                    If ans1 = "" Then
                        ' With Id auto-increment and no other key sent, a generated 42 gives
                        ' Id=42; with Code='A1' already in ans1 it gives Code='A1' and Id=42.
                        ans1 = ans1 & id & "=" & aid
                    Else
                        ans1 = ans1 & " and " & id & "=" & aid
                    End If

                Else
                    dp.ExecuteSQL(sqlstr)
                End If
                ' Reached only after the statement succeeded; a failure jumps to the handler and
                ' leaves the key controls as they were.
                SetReadOnly(htb)
            Catch ex As MySqlException
                ' A MySqlException with Number 1062 is replaced by the RecordExists text from
                ' iMessage; other MySqlExceptions are rethrown and other exception types pass
                ' through. Finally still releases the command and provider.
                If ex.Number = 1062 Then Throw New Exception(iMessage.GetString("RecordExists")) Else Throw ex
            Finally
                mCmd.Dispose()
                dp.Dispose()
            End Try


            ' If no key value was inserted and there is no auto-increment column, ans1 was never
            ' assigned and Nothing is returned.
            Return ans1
        End Function

        ''' <summary>
        ''' Updates one row identified by its key controls. Every column with a control gets a
        ''' parameter, but only non-key columns that are neither read-only nor auto-increment enter
        ''' the set list, and key columns form the where list joined by and. Unlike the insert,
        ''' empty input is sent: empty numbers become 0, empty dates DBNull, and empty text stays an
        ''' empty string.
        ''' </summary>
        Public Overrides Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)
            'this function use parameters in sql,so there is no risk to be attacked by sql injection.
            Dim htb As New Hashtable
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim whereStr, updateStr As String
            For Each dc As DataColumn In Dt.Columns
                Dim v As Object
                Dim ColumnName As String = dc.ColumnName
                Dim IsPK As Boolean = False
                Dim RO As Boolean = dc.ReadOnly
                For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                    Dim dcp As DataColumn = Dt.PrimaryKey(i)
                    If ColumnName = dcp.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(ColumnName), Belneren.Web.UI.WebControls.iWebControl)
                ' A missing key control would leave the where clause incomplete, so the method
                ' stops; here the provider is disconnected rather than disposed before the throw.
                If IsPK And cont Is Nothing Then
                    Dt.Dispose()
                    dp.Disconnect()
                    Throw New Exception(ColumnName & " is primary key ,but can't be found in page.Please check  whether " & ColumnName & " is added at page.")
                End If

                If Not cont Is Nothing Then
                    Dim AS_AUTO As Boolean = dc.AutoIncrement

                    ' Example: key Id Int32 with 7, Name with Ann, Qty Decimal empty and Due
                    ' DateTime empty give update T set Name=?Name,Qty=?Qty,Due=?Due where Id=?Id,
                    ' binding 7 as Int64, Qty as 0 and Due as DBNull.
                    v = cont.iValue
                    Select Case dc.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                        Case "System.DateTime"
                            If v = "" Then v = Convert.DBNull
                    End Select

                    If IsPK = False Then
                        If Not AS_AUTO And Not RO Then
                            If updateStr = "" Then updateStr = ColumnName & "=?" & ColumnName Else updateStr = updateStr & "," & ColumnName & "=?" & ColumnName
                        End If
                    Else
                        ' Key controls are locked while the where list is built, before the
                        ' statement has run.
                        cont.ReadOnly = True
                        If whereStr = "" Then whereStr = ColumnName & "=?" & ColumnName Else whereStr = whereStr & " and " & ColumnName & "=?" & ColumnName
                    End If

                    ' Read-only and auto-increment non-key columns also get a parameter here,
                    ' though no placeholder in the text names them.
                    Dim pr As New MySqlParameter("?" & ColumnName, v)
                    mCmd.Parameters.Add(pr)
                End If
            Next
            Dt.Dispose()

            ' With a composite key the where list reads A=?A and B=?B.
            Dim sqlstr As String = "update " & TBNAME & " set " & updateStr & " where " & whereStr
            Try

                dp.ExecuteSQL(sqlstr)

            Catch ex As SqlException
                Throw ex
            Finally
                mCmd.Dispose()
                dp.Dispose()
            End Try

        End Sub


        ''' <summary>
        ''' Deletes the row whose key values are given by column name in FieldValues. Only the
        ''' schema's primary key columns are looked up; other entries are ignored, and values are
        ''' bound as the collection holds them, with no type conversion. A key absent from the
        ''' collection is bound with the Nothing the lookup returns.
        ''' </summary>
        Public Overrides Sub db_Delete(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _GID As String)

            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim ColumnName As String
            Dim v As Object
            Dim whereStr As String
            ' With key parts OrderId and Line the text becomes delete from T where
            ' OrderId=?OrderId and Line=?Line.
            For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                Dim dcp As DataColumn = Dt.PrimaryKey(i)
                ColumnName = dcp.ColumnName
                If whereStr = "" Then whereStr = ColumnName & "=?" & ColumnName Else whereStr = whereStr & " and " & ColumnName & "=?" & ColumnName
                v = FieldValues(ColumnName)
                Dim pr As New MySqlParameter("?" & ColumnName, v)
                mCmd.Parameters.Add(pr)
            Next
            Dt.Dispose()

            Dim sqlstr As String = "delete from " & TBNAME & " where " & whereStr
            Try

                dp.ExecuteSQL(sqlstr)
            Catch ex As Exception
                ' The new exception carries the original message, a line break and the SQL text;
                ' the original exception type and stack are not kept.
                Throw New Exception(ex.Message + vbCrLf + sqlstr)
            Finally
                mCmd.Dispose()
                dp.Dispose()

            End Try
        End Sub

        ''' <summary>
        ''' Same insert path as the Table overload, but reads controls from an iPanel and returns
        ''' the inserted non-auto-increment key values by column name instead of a condition text.
        ''' The generated auto-increment value is written to its control only if that control
        ''' exists, and it is not added to the result.
        ''' </summary>
        Public Overrides Function db_Insert(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection

            Dim nvc As New Specialized.NameValueCollection
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim htb As New Hashtable()
            Dim id As String
            Dim fn, ans, ans1, sqlstr As String
            For Each dc As DataColumn In Dt.Columns
                ' v is a String in this overload, so a converted number is turned back into text:
                ' 007 becomes 7, and the parameter carries that text.
                Dim v As String
                Dim ColumnName As String = dc.ColumnName
                Dim IsPK As Boolean = False
                Dim RO As Boolean = dc.ReadOnly
                For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                    Dim dcp As DataColumn = Dt.PrimaryKey(i)
                    If ColumnName = dcp.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(ColumnName), Belneren.Web.UI.WebControls.iWebControl)
                If IsPK And cont Is Nothing Then
                    Dt.Dispose()
                    dp.Disconnect()
                    Throw New Exception(ColumnName & " is primary key ,but can't be found in page.Please check  whether " & ColumnName & " is added at page.")
                End If

                ' The auto-increment test comes before the control test, so a generated value is
                ' read back even when the page has no control for that column.
                Dim AS_AUTO As Boolean = dc.AutoIncrement
                If AS_AUTO Then id = ColumnName

                If Not cont Is Nothing Then

                    If Not AS_AUTO And Not RO And cont.iValue <> "" Then
                        v = cont.iValue
                        Select Case dc.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                        End Select

                        If fn = "" Then fn = ColumnName Else fn &= "," & ColumnName
                        If ans = "" Then ans = "?" & ColumnName Else ans &= ",?" & ColumnName
                        ' Only key columns the caller filled in enter the result and htb, so an
                        ' auto-increment key is not passed to SetReadOnly.
                        If IsPK And Not AS_AUTO Then
                            nvc.Add(ColumnName, v)
                            htb(ColumnName) = cont
                        End If
                        Dim pr As New MySqlParameter("?" & ColumnName, v)
                        mCmd.Parameters.Add(pr)
                    End If
                End If
            Next
            Dt.Dispose()

            sqlstr = "insert into " & TBNAME & "(" & fn & ") values (" & ans & ")"
            Try
                If id <> "" Then
                    sqlstr &= ";SELECT LAST_INSERT_ID();"
                    Dim aid As Object = dp.ExecuteScalar(sqlstr)
                    Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(id), Belneren.Web.UI.WebControls.iWebControl)
                    ' The control is checked here because, unlike the Table overload, id can name
                    ' a column with no control on the page.
                    If Not cont Is Nothing Then cont.iValue = aid
                Else
                    dp.ExecuteSQL(sqlstr)
                End If
                SetReadOnly(htb)
            Catch ex As MySqlException
                If ex.Number = 1062 Then Throw New Exception(iMessage.GetString("RecordExists")) Else Throw ex
            Finally
                mCmd.Dispose()
                dp.Dispose()
            End Try

            ' An empty collection means no non-auto-increment key value was sent.
            Return nvc
        End Function

        ''' <summary>
        ''' Same update as the Table overload; it also returns the converted key values used in the
        ''' where clause, by column name, so the caller can reload the row.
        ''' </summary>
        Public Overrides Function db_Update(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String) As System.Collections.Specialized.NameValueCollection
            Dim nvc As New Specialized.NameValueCollection
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim whereStr, updateStr As String
            For Each dc As DataColumn In Dt.Columns
                Dim v As Object
                Dim ColumnName As String = dc.ColumnName
                Dim IsPK As Boolean = False
                Dim RO As Boolean = dc.ReadOnly
                For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                    Dim dcp As DataColumn = Dt.PrimaryKey(i)
                    If ColumnName = dcp.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next

                Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(ColumnName), Belneren.Web.UI.WebControls.iWebControl)
                If IsPK And cont Is Nothing Then
                    Dt.Dispose()
                    dp.Disconnect()
                    Throw New Exception(ColumnName & " is primary key ,but can't be found in page.Please check  whether " & ColumnName & " is added at page.")
                End If

                If Not cont Is Nothing Then
                    Dim AS_AUTO As Boolean = dc.AutoIncrement

                    v = cont.iValue
                    Select Case dc.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                        Case "System.DateTime"
                            If v = "" Then v = Convert.DBNull
                    End Select

                    If IsPK = False Then
                        If Not AS_AUTO And Not RO Then
                            If updateStr = "" Then updateStr = ColumnName & "=?" & ColumnName Else updateStr = updateStr & "," & ColumnName & "=?" & ColumnName
                        End If
                    Else
                        If whereStr = "" Then whereStr = ColumnName & "=?" & ColumnName Else whereStr = whereStr & " and " & ColumnName & "=?" & ColumnName
                        ' nvc receives the converted value, so an integer key entered as 007 is
                        ' returned as 7.
                        nvc.Add(ColumnName, v)
                        cont.ReadOnly = True
                    End If

                    Dim pr As New MySqlParameter("?" & ColumnName, v)
                    mCmd.Parameters.Add(pr)
                End If
            Next
            Dt.Dispose()

            Dim sqlstr As String = "update " & TBNAME & " set " & updateStr & " where " & whereStr
            Try
                dp.ExecuteSQL(sqlstr)
            Catch ex As SqlException
                Throw ex
            Finally
                mCmd.Dispose()
                dp.Dispose()
            End Try

            Return nvc
        End Function


        ''' <summary>
        ''' Loads the row whose keys are in _KeyValues into the panel's controls. Index 0 of the
        ''' result holds the decoded key values used, index 1 the text written to each control.
        ''' Every primary key column is read from _KeyValues and URL-decoded first, so A%20B is
        ''' matched as A B. Only the first row the reader returns is used; if there is none, the
        ''' controls are left unchanged and index 1 is empty.
        ''' </summary>
        Public Overrides Function db_Query(ByVal FieldValues As Web.UI.WebControls.iPanel, ByVal _GID As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As System.Collections.Specialized.NameValueCollection()

            Dim nvc As New Specialized.NameValueCollection
            Dim res As New Specialized.NameValueCollection
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim arr As New ArrayList
            Dim whereStr As String
            For Each dc As DataColumn In Dt.Columns
                Dim ColumnName As String = dc.ColumnName
                Dim IsPK As Boolean = False
                For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                    Dim dcp As DataColumn = Dt.PrimaryKey(i)
                    If ColumnName = dcp.ColumnName Then
                        IsPK = True
                        Exit For
                    End If
                Next
                If IsPK Then
                    ' Keys are bound as strings whatever the column type.
                    Dim v As String = HttpUtility.UrlDecode(_KeyValues(ColumnName))
                    If whereStr = "" Then whereStr = ColumnName & "=?" & ColumnName Else whereStr = whereStr & " and " & ColumnName & "=?" & ColumnName
                    Dim pr As New MySqlParameter("?" & ColumnName, v)
                    mCmd.Parameters.Add(pr)
                    res.Add(ColumnName, v)

                    ' arr keeps the key column names so the matching controls can be locked once
                    ' filled.
                    arr.Add(ColumnName)
                End If
            Next
            Dt.Dispose()
            Dim sql As String = "select * from " & TBNAME & " where " & whereStr
            Dim dr As IDataReader
            Try
                dr = dp.GetDataReader(sql)
                If dr.Read Then

                    ' The loop follows the reader's columns, not the schema's; a column with no
                    ' matching control is skipped and left out of the returned collection.
                    For i As Integer = 0 To dr.FieldCount - 1
                        Dim v As String
                        Dim ColumnName As String = dr.GetName(i)
                        Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(ColumnName), Belneren.Web.UI.WebControls.iWebControl)

                        If Not cont Is Nothing Then
                            If Not IsDBNull(dr(i)) Then

                                Select Case dr.GetFieldType(i).ToString
                                    Case "System.Boolean"
                                        ' Booleans are shown as 1 or 0 rather than True or False.
                                        If dr.GetValue(i) = True Then v = "1" Else If dr.GetValue(i) = False Then v = "0"
                                    Case "System.Byte[]"
                                        ' Binary columns are shown as an empty string; the bytes
                                        ' are not copied to the control.
                                        v = ""
                                    Case "System.DateTime"
                                        ' In a custom format the / stands for the provider's date
                                        ' separator, so fixing it to / keeps yyyy/MM/dd on any
                                        ' culture; month and day are padded to two digits and the
                                        ' time part is dropped.
                                        Dim usFormat As New System.Globalization.DateTimeFormatInfo()
                                        usFormat.DateSeparator = "/" 'Stops automatic interpretation of "." to "/"
                                        v = dr.GetDateTime(i).ToString("yyyy/MM/dd", usFormat)
                                    Case "System.Guid"
                                        v = dr.GetGuid(i).ToString
                                    Case Else
                                        ' Other types rely on VB converting the value to a String
                                        ' on assignment.
                                        v = dr.GetValue(i)
                                End Select

                                cont.iValue = v : nvc.Add(ColumnName, v)
                            Else
                                ' A database NULL clears the control and is returned as an empty
                                ' string.
                                cont.iValue = "" : nvc.Add(ColumnName, "")
                            End If
                            ' Key controls are locked after filling so the loaded row's key cannot
                            ' be edited on the page.
                            If arr.Contains(ColumnName) Then cont.ReadOnly = True
                        End If
                    Next

                End If

                ' Dim ret(2) declares indexes 0 to 2, so the array has three slots; only 0 and 1
                ' are filled and slot 2 stays Nothing. Each new collection is replaced at once by
                ' res or nvc.
                Dim ret(2) As Specialized.NameValueCollection
                ret(0) = New Specialized.NameValueCollection : ret(0) = res
                ret(1) = New Specialized.NameValueCollection : ret(1) = nvc

                Return ret
            Catch ex As Exception
                Throw ex
            Finally
                ' dr stays Nothing if GetDataReader throws, hence the check before Close.
                If Not dr Is Nothing Then dr.Close()
                mCmd.Dispose()
                dp.Dispose()

            End Try


        End Function

        ''' <summary>
        ''' Deletes the row whose key values are in the panel's controls. Every key column must have
        ''' a control, or the method throws before any SQL runs; values are bound as the raw iValue
        ''' text with no type conversion.
        ''' </summary>
        Public Overrides Sub db_Delete(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _GID As String)
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim TBNAME As String = ModularService.GetTableName(_GID)
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            Dim mCmd As IDbCommand = dp.GetCommand
            Dim ColumnName As String
            Dim v As Object
            Dim whereStr As String
            For i As Integer = 0 To Dt.PrimaryKey.Length - 1
                Dim dcp As DataColumn = Dt.PrimaryKey(i)

                ColumnName = dcp.ColumnName
                Dim cont As Belneren.Web.UI.WebControls.iWebControl = CType(FieldValues.FindControl(ColumnName), Belneren.Web.UI.WebControls.iWebControl)
                If cont Is Nothing Then Throw New Exception(ColumnName & " is primary key ,but can't be found in page.Please check  whether " & ColumnName & " is added at page.")
                If whereStr = "" Then whereStr = ColumnName & "=?" & ColumnName Else whereStr = whereStr & " and " & ColumnName & "=?" & ColumnName

                v = cont.iValue

                Dim pr As New MySqlParameter("?" & ColumnName, v)
                mCmd.Parameters.Add(pr)
            Next
            Dt.Dispose()
            Try
                Dim sqlstr As String = "delete from " & TBNAME & " where " & whereStr
                dp.ExecuteSQL(sqlstr)
            Catch ex As Exception
                Throw ex
            Finally
                mCmd.Dispose()
                dp.Dispose()
            End Try

        End Sub


#Region "V5"

        ''' <summary>
        ''' Inserts one row from a name/value collection into TableName. A column is inserted only
        ''' if the collection has a key with the same name, compared without regard to case, and the
        ''' column is neither read-only nor auto-increment; other keys are ignored. A caller's
        ''' command can be passed to share its connection or transaction; otherwise a new command is
        ''' made on the provider's connection.
        ''' </summary>
        Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TableName)
            ' A caller's command keeps its own Connection; the method opens it only if it is
            ' closed.
            Dim mCmd As IDbCommand = _dbCommand
            If mCmd Is Nothing Then
                mCmd = dp.GetCommand
                mCmd.Connection = dp.GetConnection
            End If

            Dim IsSame As Boolean = False
            Dim IsPK As Boolean = False
            Dim whereStr As String = ""
            Dim updateStr As String = ""
            Dim v As Object
            Dim autoStr As String = ""
            For Each dc As DataColumn In Dt.Columns
                IsSame = False : IsPK = False
                Dim ReadOnlyS As Boolean = dc.ReadOnly
                Dim AutoS As Boolean = dc.AutoIncrement
                If AutoS Then autoStr = dc.ColumnName

                ' A key named code matches a column named Code.
                For Each cn As String In FieldsAndValues.AllKeys
                    If LCase(cn) = LCase(dc.ColumnName) Then
                        IsSame = True
                        Exit For
                    End If
                Next
                If IsSame And Not ReadOnlyS And Not AutoS Then

                    For Each dcp As DataColumn In Dt.PrimaryKey
                        If dcp.ColumnName.ToUpper = dc.ColumnName.ToUpper Then
                            IsPK = True
                            Exit For
                        End If
                    Next
                    ' Here whereStr collects the column list and updateStr the placeholders.
                    ' Example: columns Id (auto), Code and Qty Int32 with code A1, qty empty and
                    ' note x give insert into T(Code,Qty) values (?Code,?Qty) with Qty bound as 0;
                    ' note is not a column and is skipped.
                    If whereStr = "" Then whereStr += dc.ColumnName Else whereStr &= "," & dc.ColumnName
                    If updateStr = "" Then updateStr &= "?" & dc.ColumnName Else updateStr &= ",?" & dc.ColumnName

                    Dim cn As String = dc.ColumnName
                    ' The value is read by the schema's spelling of the name; a
                    ' NameValueCollection made with the default constructor compares keys without
                    ' regard to case, so code and Code find the same entry.
                    v = FieldsAndValues.Item(cn)
                    Select Case dc.DataType.ToString
                        Case "System.Decimal", "System.Double", "System.Single"
                            ' An empty value for a numeric column becomes 0 rather than NULL; text
                            ' that is not a number makes Convert throw.
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                    End Select

                    Dim pr As New MySqlParameter("?" & cn, v)
                    mCmd.Parameters.Add(pr)

                End If

            Next
            Dt.Dispose()

            Dim sqlstr As String = "insert into " & TableName & "(" & whereStr & ") values (" & updateStr & ")"
            Try
                If mCmd.Connection.State = ConnectionState.Closed Then mCmd.Connection.Open()
                ' The text is set after all parameters are added, so it runs with the whole set
                ' bound.
                mCmd.CommandText = sqlstr
                mCmd.ExecuteNonQuery()
            Catch ex As MySqlException
                ' As in db_Insert, Number 1062 becomes the RecordExists message.
                If ex.Number = 1062 Then Throw New Exception(iMessage.GetString("RecordExists")) Else Throw ex
            Finally
                ' A command made here is disposed; a caller's command is kept and only its
                ' parameters are cleared, so the next statement on it does not see these names.
                ' dp.Disconnect runs in both cases.
                If _dbCommand Is Nothing Then mCmd.Dispose() Else _dbCommand.Parameters.Clear()
                dp.Disconnect()

                ' Only this method's copy of the reference is cleared, since the parameter is
                ' ByVal; the caller's collection is untouched.
                FieldsAndValues = Nothing
            End Try
            ' True comes back whenever no exception escaped; failure is signalled by throwing,
            ' never by False.
            Return True
        End Function

        ''' <summary>
        ''' Updates the row picked by the key columns present in FieldsAndValues. A matching key
        ''' column joins the where list, a matching column that is neither key, read-only nor
        ''' auto-increment joins the set list, and other matches are skipped. Example: key Id with
        ''' id 7, name Ann and an empty Int32 qty gives update T set Name=?Name,Qty=?Qty where
        ''' Id=?Id, with Qty bound as 0.
        ''' </summary>
        Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean

            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim mCmd As IDbCommand = _dbCommand
            If mCmd Is Nothing Then
                mCmd = dp.GetCommand
                mCmd.Connection = dp.GetConnection
            End If

            Dim IsSame As Boolean = False
            Dim IsPK As Boolean = False
            Dim whereStr As String = ""
            Dim updateStr As String = ""
            Dim v As Object
            Dim autostr As String = ""
            Dim sqlstr As String
            For Each dc As DataColumn In Dt.Columns
                IsSame = False : IsPK = False
                Dim ReadOnlyS As Boolean = dc.ReadOnly
                Dim AutoS As Boolean = dc.AutoIncrement
                If AutoS Then autostr = dc.ColumnName

                For Each ns As String In FieldsAndValues.AllKeys
                    If LCase(ns) = LCase(dc.ColumnName) Then
                        IsSame = True
                        Exit For
                    End If
                Next

                If IsSame Then
                    For Each dcp As DataColumn In Dt.PrimaryKey
                        If dcp.ColumnName.ToUpper = dc.ColumnName.ToUpper Then
                            IsPK = True
                            Exit For
                        End If
                    Next

                    ' A read-only or auto-increment key still enters the where list, since it
                    ' identifies the row.
                    If IsPK Or (Not ReadOnlyS And Not AutoS) Then

                        If IsPK Then
                            If whereStr = "" Then whereStr = whereStr & dc.ColumnName & "=?" & dc.ColumnName Else whereStr = whereStr & " and " & dc.ColumnName & "=?" & dc.ColumnName
                        Else
                            If Not ReadOnlyS And Not AutoS Then
                                If updateStr = "" Then updateStr = updateStr & dc.ColumnName & "=?" & dc.ColumnName Else updateStr = updateStr & "," & dc.ColumnName & "=?" & dc.ColumnName
                            End If
                        End If

                        v = FieldsAndValues.Item(dc.ColumnName)
                        Select Case dc.DataType.ToString
                            Case "System.Decimal", "System.Double", "System.Single"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                            Case "System.DateTime"
                                ' An empty date becomes DBNull, so the column is set to NULL;
                                ' empty text stays an empty string.
                                If v = "" Then v = Convert.DBNull
                        End Select

                        Dim pr As New MySqlParameter("?" & dc.ColumnName, v)
                        mCmd.Parameters.Add(pr)
                    End If
                End If
            Next
            Dt.Dispose()

            sqlstr = "update " & TableName & " set " & updateStr & " where " & whereStr
            Try
                If mCmd.Connection.State = ConnectionState.Closed Then mCmd.Connection.Open()
                ' If no writable column was supplied, nothing is executed and the method still
                ' returns True, so a collection holding only key values does nothing.
                If Trim(updateStr) <> "" Then
                    mCmd.CommandText = sqlstr
                    mCmd.ExecuteNonQuery()
                End If
            Catch ex As SqlException
                ' Only a SqlException with Number 2627 is mapped to RecordExists here; other
                ' exception types pass through.
                If ex.Number = 2627 Then Throw New Exception(iMessage.GetString("RecordExists")) Else Throw ex
            Finally
                If _dbCommand Is Nothing Then mCmd.Dispose() Else mCmd.Parameters.Clear()
                dp.Disconnect()
                FieldsAndValues = Nothing
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Updates every row matching WhereKeysAndValues with the writable columns in
        ''' FieldsAndValues. Where keys are not limited to the primary key: any key naming a table
        ''' column is used, and its value is bound as the raw string. Key columns in FieldsAndValues
        ''' are written like any other writable column, because IsPK is not tested here.
        ''' </summary>
        Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim mCmd As IDbCommand = _dbCommand
            If mCmd Is Nothing Then
                mCmd = dp.GetCommand
                mCmd.Connection = dp.GetConnection
            End If

            Dim IsSame As Boolean = False
            Dim IsPK As Boolean = False
            Dim whereStr As String = ""
            Dim updateStr As String = ""
            Dim v As Object
            Dim sqlstr, autostr As String

            Dim pr1 As MySqlParameter
            ' The where parameters are added before the set parameters; the placeholder uses the
            ' caller's spelling of the key.
            For Each tmp As String In WhereKeysAndValues.AllKeys
                If Dt.Columns.IndexOf(tmp) > -1 Then ' Means the column is on the table.
                    If Not whereStr = "" Then whereStr = whereStr & " and "
                    whereStr = whereStr & tmp & "=?" & tmp
                    pr1 = New MySqlParameter("?" & tmp, WhereKeysAndValues.Item(tmp))
                    mCmd.Parameters.Add(pr1)
                End If
            Next
            For Each dc As DataColumn In Dt.Columns
                IsSame = False : IsPK = False
                Dim ReadOnlyS As Boolean = dc.ReadOnly
                Dim AutoS As Boolean = dc.AutoIncrement
                If AutoS Then autostr = dc.ColumnName

                For Each cn As String In FieldsAndValues.AllKeys
                    If LCase(cn) = LCase(dc.ColumnName) Then
                        IsSame = True
                        Exit For
                    End If
                Next

                ' Example: columns Status, Qty Int32 and Note with qty 3, note empty and where
                ' status open give update T set Qty=?Qty,Note=?Note where status=?status, binding
                ' Qty as 3 (Int64) and Note as an empty string.
                If IsSame And (Not ReadOnlyS And Not AutoS) Then
                    If updateStr = "" Then updateStr = updateStr & dc.ColumnName & "=?" & dc.ColumnName Else updateStr = updateStr & "," & dc.ColumnName & "=?" & dc.ColumnName
                    v = FieldsAndValues.Item(dc.ColumnName)
                    Dim tmpDT As String = dc.DataType.ToString
                    Select Case tmpDT
                        Case "System.Decimal", "System.Double", "System.Single"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                        Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                        Case "System.DateTime"
                            If v = "" Then v = Convert.DBNull
                    End Select

                    Dim pr As New MySqlParameter("?" & dc.ColumnName, v)
                    mCmd.Parameters.Add(pr)
                End If


            Next
            Dt.Dispose()

            sqlstr = "update " & TableName & " set " & updateStr & " where " & whereStr
            Try
                If mCmd.Connection.State = ConnectionState.Closed Then mCmd.Connection.Open()
                ' As in the other overload, an empty set list means nothing runs but True is
                ' returned.
                If Trim(updateStr) <> "" Then
                    mCmd.CommandText = sqlstr
                    mCmd.ExecuteNonQuery()
                End If
            Catch ex As SqlException
                If ex.Number = 2627 Then Throw New Exception(iMessage.GetString("RecordExists")) Else Throw ex
            Finally
                ' Same cleanup rule as the other NV methods: dispose a command made here,
                ' otherwise only clear its parameters.
                If _dbCommand Is Nothing Then mCmd.Dispose() Else mCmd.Parameters.Clear()
                dp.Disconnect()
                FieldsAndValues = Nothing
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Deletes rows matching the entries of WhereKeysAndValues that name a primary key column,
        ''' compared without regard to case; other entries are ignored. Returns False without
        ''' touching the table when no entry names a key column, and True after a delete.
        ''' </summary>
        Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal _dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            Dim v As Object
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim Dt As DataTable = dp.GetDataTableSchemaOnly(TableName)
            Dim mCmd As IDbCommand = _dbCommand
            If mCmd Is Nothing Then
                mCmd = dp.GetCommand
                mCmd.Connection = dp.GetConnection
            End If

            Dim whereStr As String = ""
            Dim sqlstr As String
            For Each wn As String In WhereKeysAndValues.AllKeys
                For Each dcp As DataColumn In Dt.PrimaryKey
                    If LCase(wn) = LCase(dcp.ColumnName) Then
                        If whereStr <> "" Then whereStr = whereStr & " and "
                        ' The placeholder uses the caller's spelling while the parameter below
                        ' uses the schema's. Example: key OrderId Int32 with orderid 5 and status
                        ' x gives delete from T Where orderid=?orderid, with ?OrderId bound as 5
                        ' (Int64) and status ignored.
                        whereStr = whereStr & wn & "=?" & wn
                        v = WhereKeysAndValues.Item(dcp.ColumnName)
                        Dim tmpDT As String = dcp.DataType.ToString
                        Select Case tmpDT
                            Case "System.Decimal", "System.Double", "System.Single"
                                ' An empty numeric key becomes 0, so the condition then matches
                                ' the row whose key is 0.
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToDecimal(v)
                            Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                If v = "" Then v = Convert.ToInt32(0) Else v = Convert.ToInt64(v)
                        End Select

                        Dim pr As New MySqlParameter("?" & dcp.ColumnName, v)
                        mCmd.Parameters.Add(pr)
                    End If
                Next
            Next
            Dt.Dispose()
            ' Only the local ByVal reference is cleared; the caller's collection is unchanged.
            WhereKeysAndValues = Nothing
            If whereStr <> "" Then
                sqlstr = "delete from " & TableName & " Where " & whereStr
                Try
                    If mCmd.Connection.State = ConnectionState.Closed Then mCmd.Connection.Open()
                    mCmd.CommandText = sqlstr
                    mCmd.ExecuteNonQuery()
                Catch ex As SqlException
                    If ex.Number = 2627 Then Throw New Exception(iMessage.GetString("RecordExists")) Else Throw ex
                Finally
                    If _dbCommand Is Nothing Then mCmd.Dispose() Else mCmd.Parameters.Clear()
                    dp.Disconnect()
                End Try
                Return True
            Else
                ' The no-key path releases the command and connection the same way as the Finally
                ' above.
                If _dbCommand Is Nothing Then mCmd.Dispose() Else mCmd.Parameters.Clear()
                dp.Disconnect()
                Return False
            End If

        End Function


        ''' <summary>
        ''' Writes every row of FieldValues into the target table in one transaction, replacing any
        ''' stored row with the same key by running a delete by key and then an insert for each row.
        ''' The target is _TableName, or the DataTable's own TableName when that is empty, and only
        ''' columns present in both the stored schema and FieldValues take part. If any row fails
        ''' the transaction is rolled back and nothing is saved; the return value is always an empty
        ''' string.
        ''' </summary>
        Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, Optional ByVal _TableName As String = "") As String
            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim mCmd As IDbCommand

            Dim mv As Object
            Dim atStr As String
            Dim mTable As New DataTable
            ' Working on a copy keeps AcceptChanges from altering the caller's table;
            ' AcceptChanges drops rows marked Deleted, so those rows are not saved.
            mTable = FieldValues.Copy
            Dim tmpDT As DataTable
            Dim TBNAME As String
            If _TableName = "" Then TBNAME = mTable.TableName Else TBNAME = _TableName

            tmpDT = New DataTable
            Dim dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            tmpDT = dt.Copy
            For Each dc As DataColumn In dt.Columns
                ' tmpDT keeps only the target columns FieldValues also has; its key, read-only and
                ' auto-increment flags come from the stored schema, not from FieldValues.
                If mTable.Columns.IndexOf(dc.ColumnName) < 0 Then tmpDT.Columns.Remove(dc.ColumnName)
            Next
            mTable.AcceptChanges()
            tmpDT.AcceptChanges()
            dt.Dispose()
            'Prepare To Run Command
            mCmd = dp.GetCommand
            'Open command connection
            dp.GetConnection.Open()
            'Set command connection
            mCmd.Connection = dp.GetConnection
            'Prepare to transaction
            Dim mTrans As IDbTransaction = dp.GetConnection.BeginTransaction()
            'Set Command Transaction
            mCmd.Transaction = mTrans

            Try
                For Each dr As DataRow In mTable.Rows
                    atStr = ""

                    ' Parameters are cleared per row because one command runs every row and the
                    ' names repeat.
                    mCmd.Parameters.Clear()
                    Dim ColumnNames As String = ""
                    Dim ColumnValues As String = ""

                    Dim whereStr As String = " Where "
                    Dim p_k As Boolean = False
                    Dim al_o As Boolean = False
                    Dim auto As Boolean = False
                    Dim cn As String
                    For Each filedCol As DataColumn In tmpDT.Columns
                        p_k = False
                        al_o = False
                        auto = False
                        cn = filedCol.ColumnName
                        al_o = filedCol.ReadOnly
                        auto = filedCol.AutoIncrement
                        If auto Then atStr = cn

                        For Each tmp As DataColumn In tmpDT.PrimaryKey
                            If cn.ToLower = tmp.ColumnName.ToLower Then
                                p_k = True
                                ' Each key part is added as Col=?Col followed by and, and the last
                                ' and is cut off after the loop.
                                whereStr = whereStr & cn & "=?" & cn & " and "
                                Exit For
                            End If
                        Next
                        If al_o = False And auto = False Then
                            If ColumnNames = "" Then ColumnNames = cn Else ColumnNames = ColumnNames & "," & cn
                            If ColumnValues = "" Then ColumnValues = "?" & cn Else ColumnValues = ColumnValues & ",?" & cn
                            mv = dr(cn)
                            Dim tmpDT1 As String = filedCol.DataType.ToString
                            Select Case tmpDT1
                                Case "System.Decimal", "System.Double", "System.Single"
                                    ' Here any value that is not numeric, including DBNull and
                                    ' empty text, becomes 0, unlike the NV methods, which test
                                    ' only for empty text.
                                    If Not IsNumeric(mv) Then mv = Convert.ToInt32(0) Else mv = Convert.ToDecimal(mv)
                                Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    If Not IsNumeric(mv) Then mv = Convert.ToInt32(0) Else mv = Convert.ToInt64(mv)
                            End Select

                            Dim pr12 As New MySqlParameter("?" & cn, mv)
                            mCmd.Parameters.Add(pr12)
                        Else
                            ' A read-only or auto-increment key column is not inserted, but its
                            ' value is still bound for the delete's where clause. An
                            ' auto-increment key is inserted with its existing value, so the row
                            ' keeps its id.
                            If p_k Then
                                mv = dr(cn)
                                Dim pr As New MySqlParameter("?" & cn, mv)
                                mCmd.Parameters.Add(pr)
                                If auto Then
                                    If ColumnNames = "" Then ColumnNames = cn Else ColumnNames = ColumnNames & "," & cn
                                    If ColumnValues = "" Then ColumnValues = "?" & cn Else ColumnValues = ColumnValues & ",?" & cn
                                End If
                            End If
                        End If
                    Next

                    If whereStr <> " Where " Then
                        ' Mid keeps all but the last four characters, removing the final and with
                        ' its space. Example: auto-increment key Id with Id 3 and Name B gives
                        ' Delete From T Where Id=?Id ;insert into T(Id,Name) values (?Id,?Name),
                        ' so one ?Id parameter serves both statements.
                        whereStr = Mid(whereStr, 1, Len(whereStr) - 4)
                        whereStr = "Delete From " & TBNAME & whereStr & ";"
                    Else
                        ' Without a primary key no delete is added and each row is a plain insert,
                        ' so saving the same rows twice inserts them twice.
                        whereStr = ""
                    End If

                    Dim sqlstr As String = whereStr & "insert into " & TBNAME & "(" & ColumnNames & ") values (" & ColumnValues & ")"
                    Try
                        mCmd.CommandText = sqlstr
                        mCmd.ExecuteNonQuery()
                    Catch ex As MySqlException
                        ' A row failure is rethrown with the table name or the SQL text; the outer
                        ' handler then rolls back every row written so far.
                        If ex.Number = 1062 Then Throw New Exception("TableName:" & TBNAME & "      Record has already Existed") Else Throw New Exception("Sql:" & sqlstr & "<br />Err:" & ex.Message)
                    End Try

                Next
                mTrans.Commit()
            Catch ex As Exception
                ' The rollback undoes all rows of this call; only the message is kept in the
                ' rethrown exception.
                mTrans.Rollback()
                Throw New Exception(ex.Message)
            Finally
                mCmd.Dispose()
                mTable.Dispose()
                tmpDT.Dispose()
                dp.Disconnect()
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Same delete-then-insert per row as the other overload, but on a caller's command or a
        ''' new one, with no transaction of its own. Without a transaction on the caller's command,
        ''' each row is written as it runs, so rows before a failing one stay saved.
        ''' </summary>
        Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, ByVal _dbCommand As System.Data.IDbCommand, Optional ByVal _TableName As String = "") As String

            Dim dp As BaseDataProvider = DbSelector.GetDbClass
            Dim mCmd As IDbCommand
            Dim mv As Object
            Dim atStr As String
            Dim mTable As New DataTable
            mTable = FieldValues.Copy
            Dim tmpDT As DataTable
            Dim TBNAME As String
            If _TableName = "" Then TBNAME = mTable.TableName Else TBNAME = _TableName

            tmpDT = New DataTable
            Dim dt As DataTable = dp.GetDataTableSchemaOnly(TBNAME)
            tmpDT = dt.Copy
            For Each dc As DataColumn In dt.Columns
                If mTable.Columns.IndexOf(dc.ColumnName) < 0 Then tmpDT.Columns.Remove(dc.ColumnName)
            Next
            mTable.AcceptChanges()
            tmpDT.AcceptChanges()
            dt.Dispose()

            'Prepare To Run Command
            mCmd = _dbCommand
            If mCmd Is Nothing Then
                mCmd = dp.GetCommand
                mCmd.Connection = dp.GetConnection
            End If
            ' The connection is opened only when closed, so a caller's open connection and any
            ' transaction on it are kept.
            If mCmd.Connection.State = ConnectionState.Closed Then mCmd.Connection.Open()

            Try
                For Each dr As DataRow In mTable.Rows
                    atStr = ""

                    mCmd.Parameters.Clear()
                    Dim ColumnNames As String = ""
                    Dim ColumnValues As String = ""

                    Dim whereStr As String = " Where "
                    Dim p_k As Boolean = False
                    Dim al_o As Boolean = False
                    Dim auto As Boolean = False
                    Dim cn As String
                    For Each filedCol As DataColumn In tmpDT.Columns
                        p_k = False
                        al_o = False
                        auto = False
                        cn = filedCol.ColumnName
                        al_o = filedCol.ReadOnly
                        auto = filedCol.AutoIncrement
                        If auto Then atStr = cn

                        For Each tmp As DataColumn In tmpDT.PrimaryKey
                            If cn.ToLower = tmp.ColumnName.ToLower Then
                                p_k = True
                                whereStr = whereStr & cn & "=?" & cn & " and "
                                Exit For
                            End If
                        Next
                        If al_o = False And auto = False Then
                            If ColumnNames = "" Then ColumnNames = cn Else ColumnNames = ColumnNames & "," & cn
                            If ColumnValues = "" Then ColumnValues = "?" & cn Else ColumnValues = ColumnValues & ",?" & cn
                            mv = dr(cn)

                            Dim tmpDT1 As String = filedCol.DataType.ToString
                            Select Case tmpDT1
                                Case "System.Decimal", "System.Double", "System.Single"
                                    If Not IsNumeric(mv) Then mv = Convert.ToInt32(0) Else mv = Convert.ToDecimal(mv)
                                Case "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                                    If Not IsNumeric(mv) Then mv = Convert.ToInt32(0) Else mv = Convert.ToInt64(mv)
                            End Select

                            Dim pr12 As New MySqlParameter("?" & cn, mv)
                            mCmd.Parameters.Add(pr12)
                        Else
                            If p_k Then
                                mv = dr(cn)
                                Dim pr As New MySqlParameter("?" & cn, mv)
                                mCmd.Parameters.Add(pr)
                                If auto Then
                                    If ColumnNames = "" Then ColumnNames = cn Else ColumnNames = ColumnNames & "," & cn
                                    If ColumnValues = "" Then ColumnValues = "?" & cn Else ColumnValues = ColumnValues & ",?" & cn
                                End If
                            End If
                        End If
                    Next

                    If whereStr <> " Where " Then
                        whereStr = Mid(whereStr, 1, Len(whereStr) - 4)
                        whereStr = "Delete From " & TBNAME & whereStr & ";"
                    Else
                        whereStr = ""
                    End If

                    Dim sqlstr As String = whereStr & "insert into " & TBNAME & "(" & ColumnNames & ") values (" & ColumnValues & ")"
                    Try
                        mCmd.CommandText = sqlstr
                        mCmd.ExecuteNonQuery()
                    Catch ex As MySqlException
                        If ex.Number = 1062 Then Throw New Exception("TableName:" & TBNAME & "      Record has already Existed") Else Throw New Exception("Sql:" & sqlstr & "<br />Err:" & ex.Message)
                    End Try

                Next
            Catch ex As Exception
                ' Only the message is kept, and no rollback happens here; that is left to whoever
                ' owns any transaction on the command.
                Throw New Exception(ex.Message)
            Finally
                ' A caller's command keeps its connection and loses the last row's parameters.
                If _dbCommand Is Nothing Then mCmd.Dispose() Else _dbCommand.Parameters.Clear()
                mTable.Dispose()
                tmpDT.Dispose()
                dp.Disconnect()
            End Try

            Return ""
        End Function

        ''' <summary>
        ''' Delete the record from the given tbale.
        ''' </summary>
        ''' <param name="WhereKeysAndValues"></param>
        ''' <param name="TableName"></param>
        ''' <param name="_GID"></param>
        ''' <param name="dbCommand"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            ' Runs the "bd" hook, then the delete, then the "ad" hook, all with the same
            ' dbCommand. If a step throws, the steps after it are skipped. A False result from the
            ' inner delete is not checked, so the after hook still runs. The result is that of
            ' the inner delete.
            Call DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "bd")
            Dim res As Boolean = NV_Delete(WhereKeysAndValues, TableName, dbCommand)
            Call DB_Behavior(dbCommand, WhereKeysAndValues, _GID, "ad")
            Return res

        End Function

        ''' <summary>
        ''' Insert data into the given table.
        ''' </summary>
        ''' <param name="FieldsAndValues"></param>
        ''' <param name="TableName"></param>
        ''' <param name="_GID"></param>
        ''' <param name="dbCommand"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            ' Same before, run, after order as the delete wrapper, and this one also returns
            ' the inner call's result.
            Call DB_Behavior(dbCommand, FieldsAndValues, _GID, "bi")
            Dim res As Boolean = NV_Insert(FieldsAndValues, TableName, dbCommand)
            Call DB_Behavior(dbCommand, FieldsAndValues, _GID, "ai")
            Return res

        End Function

        ''' <summary>
        ''' Update the data of the given table.
        ''' </summary>
        ''' <param name="FieldsAndValues"></param>
        ''' <param name="TableName"></param>
        ''' <param name="_GID"></param>
        ''' <param name="dbCommand"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean
            ' Calls the update overload without a where collection, so the key columns in
            ' FieldsAndValues pick the row, with the bu hook before and the au hook after on the
            ' same command. A step that throws skips the rest, and the result is the inner
            ' update's result.
            Call DB_Behavior(dbCommand, FieldsAndValues, _GID, "bu")
            Dim res As Boolean = NV_Update(FieldsAndValues, TableName, dbCommand)
            Call DB_Behavior(dbCommand, FieldsAndValues, _GID, "au")
            Return res

        End Function

#End Region

    End Class
End Namespace
