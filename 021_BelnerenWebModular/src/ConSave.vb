Imports System.Web
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business

''' <summary>
''' 條件檢查程式
''' </summary>
Public Class ConSave
    ''' <summary>
    ''' Always returns True when it returns; a failed condition is reported by throwing an exception
    ''' whose message is either the mode's rejection text or the text the condition query returned,
    ''' so callers must catch it to block the save.
    ''' </summary>
    Public Shared Function SaveConditon(ByVal _Gid As String, ByVal _ConMode As ConMode) As Boolean
        Dim _Pgid, _PageType, _AddCondition, _DataPage, _FormType, _TableName As String
        Dim _RealSQL, _EditCondition, _RetValue As String
        Dim Obj As BaseDataProvider
        Dim _TrueFalse As Boolean
        Dim Dr As DataRow
        _Pgid = ModularService.GetPgid(_Gid)
        _PageType = ModularService.GetPageType(_Pgid)
        _FormType = ModularService.GetFormType(_Gid)
        _TrueFalse = True
        ' The list ends in a comma and is searched for the page type plus a comma, so "06" matches
        ' while "03" does not; a page type outside the list skips every check and returns True.
        _DataPage = "01,02,06,07,09,10,11,12,13,14,16,17,18,"
        If _DataPage.IndexOf(_PageType & ",") > -1 Then
            ' The connection is opened only for checked page types, and the Finally block below
            ' disconnects and disposes it however the checks end.
            Obj = DbSelector.GetDbClass()
            Try
            _TableName = ModularService.GetTableName(_Gid)
            ' The addcondition, editcondition and delcondition columns of this record hold the
            ' condition templates, and a DBNull column becomes an empty template, which means no
            ' check.
            Dr = iXmlProvider.SelectSingleRecordRunTime("apmodelg", _Pgid, _Gid)
            If IsDBNull(Dr("addcondition")) = False Then
                _AddCondition = CType(Dr("addcondition"), String)
            Else
                _AddCondition = ""
            End If
            If IsDBNull(Dr("editcondition")) = False Then
                _EditCondition = CType(Dr("editcondition"), String)
            Else
                _EditCondition = ""
            End If
            If IsDBNull(Dr("delcondition")) = False Then
                ' _DataPage is reused here for the delete template and later for the delete
                ' rejection message.
                _DataPage = CType(Dr("delcondition"), String)
            Else
                _DataPage = ""
            End If
            _Pgid = "1"
            If _Pgid = "1" Then
                Select Case _ConMode
                    Case ConMode.Add
                        If _AddCondition <> "" Then
                            _RealSQL = GetRealSQL(_Gid, _AddCondition, _ConMode)
                            _DataPage = "不符合新增條件,不能新增!"
                            ' GetRealSQL can return an empty string, for example when the template
                            ' has only unresolvable field tokens, and then no query runs.
                            If _RealSQL <> "" Then
                                _RetValue = Obj.ExecuteScalar(_RealSQL)
                                ' Result rule: "0" rejects with the fixed message, "" or "1"
                                ' accepts, and any other text becomes the exception message
                                ' itself.
                                If Trim(_RetValue) = "0" Then
                                    Throw New Exception(_DataPage)
                                ElseIf Trim(_RetValue) <> "" And Trim(_RetValue) <> "1" Then
                                    Throw New Exception(_RetValue)
                                End If
                            End If
                        End If
                    Case ConMode.Edit
                        If _EditCondition <> "" Then
                            _RealSQL = GetRealSQL(_Gid, _EditCondition, _ConMode)
                            _DataPage = "不符合修改條件,不能修改!"
                            If _RealSQL <> "" Then
                                _RetValue = Obj.ExecuteScalar(_RealSQL)
                                If Trim(_RetValue) = "0" Then
                                    Throw New Exception(_DataPage)
                                ElseIf Trim(_RetValue) <> "" And Trim(_RetValue) <> "1" Then
                                    Throw New Exception(_RetValue)
                                End If
                            End If
                        End If
                    Case ConMode.Del
                        If _DataPage <> "" Then
                            _RealSQL = GetRealSQL(_Gid, _DataPage, _ConMode)
                            _DataPage = "不符合刪除條件,不能刪除!"
                            If _RealSQL <> "" Then
                                _RetValue = Obj.ExecuteScalar(_RealSQL)
                                ' This is the same rule as for add and edit; _TrueFalse is set
                                ' False only just before a throw, so it never reaches the return
                                ' as False.
                                If Trim(_RetValue) = "1" Or Trim(_RetValue) = "" Then
                                    _TrueFalse = True
                                ElseIf Trim(_RetValue) = "0" Then
                                    _TrueFalse = False
                                    Throw New Exception(_DataPage)
                                Else
                                    _TrueFalse = False
                                    Throw New Exception(_RetValue)
                                End If
                            End If
                        End If
                End Select
            End If

            Finally
                Obj.Disconnect()
                Obj.Dispose()
            End Try
        End If
        Return _TrueFalse
    End Function
    ''' <summary>
    ''' Splits the template on "@@". A token ending in "#r" (any case) takes a field value, a token
    ''' ending in "#s" takes a user profile item, and any other non-empty token is copied verbatim.
    ''' The name is the text before the first "#".
    ''' </summary>
    Private Shared Function GetRealSQL(ByVal _Gid As String, ByVal FakeSqlStr As String, ByVal _ConMode As ConMode) As String
        Dim _FormType, Value() As String
        Dim RealStr As String
        _FormType = ModularService.GetFormType(_Gid)
        RealStr = ""
        If FakeSqlStr <> "" Then
            Value = Split(FakeSqlStr, "@@")
            For Each str As String In Value
                If str.ToLower.EndsWith("#r") Then
                    ' For "f" and "bf" forms, a field value always comes from the posted form.
                    ' Other forms resolve it only when deleting: "g" reads the stored column and
                    ' "bg" reads the post. Otherwise the token adds nothing.
                    If _FormType = "f" Or _FormType = "bf" Then
                        RealStr = RealStr & ToFormLiteral(RealStr, HttpContext.Current.Request.Form(Split(str, "#")(0)))
                    ElseIf _ConMode = ConMode.Del Then
                        If _FormType = "g" Then
                            RealStr = RealStr & GetTableValue(_Gid, Split(str, "#")(0))
                        ElseIf _FormType = "bg" Then
                            RealStr = RealStr & ToFormLiteral(RealStr, HttpContext.Current.Request.Form(Split(str, "#")(0)))
                        End If
                    End If
                ElseIf str.ToLower.EndsWith("#s") Then
                    ' A profile item is appended as-is, without quoting.
                    RealStr = RealStr & UserProfile.Items(Split(str, "#")(0))
                ElseIf str <> "" Then
                    RealStr = RealStr & str
                End If
            Next
        End If
        Return RealStr
    End Function

    Public Enum ConMode
        Add
        Edit
        Del
    End Enum

    ''' <summary>
    ''' Builds and runs a one-value SELECT of column Fid from the row identified by the request's
    ''' primary-key values.
    ''' </summary>
    Public Shared Function GetTableValue(ByVal _Gid As String, ByVal Fid As String) As String
        Dim _DataStr, _CondStr, _TableValue As String
        Dim Obj As BaseDataProvider
        Dim DT As System.Data.DataTable
        Dim objvalue As Object
        Dim _Result As Object
        _DataStr = ModularService.GetTableName(_Gid)
        _CondStr = ""
        Obj = DbSelector.GetDbClass()
        Try
        DT = Obj.GetDataTableSchemaOnly(_DataStr)
        Dim dc As System.Data.DataColumn
        For Each dc In DT.PrimaryKey
            ' The query string wins over the posted form for each key column.
            If HttpContext.Current.Request.QueryString(dc.ColumnName) Is Nothing Then
                objvalue = HttpContext.Current.Request.Form(dc.ColumnName)
            Else
                objvalue = HttpContext.Current.Request.QueryString(dc.ColumnName)
            End If
            objvalue = ToSqlLiteral(objvalue.ToString, dc.DataType)
            _CondStr = _CondStr & _
            dc.ColumnName & "=" & objvalue.ToString & " and "
        Next
        DT.Dispose()
        If _CondStr <> "" Then
            ' Drops the trailing " and " (5 characters). For example, keys a (Int32)=5 and b
            ' (String)=x give " Where a=5 and b='x'".
            _CondStr = " Where " & Left(_CondStr, Len(_CondStr) - 5)
        End If
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.Oracle
                ' NVL and isnull turn a null column into a blank or empty string, so the SELECT
                ' yields text; an unknown database type leaves the SQL empty.
                _TableValue = "Select NVL(" & Fid & ",' ') from " & _DataStr & _CondStr
            Case DbSelector.DBType.SQLServer
                _TableValue = "Select isnull(" & Fid & ",'') from " & _DataStr & _CondStr
            Case Else
                _TableValue = ""
        End Select
        _Result = Obj.ExecuteScalar(_TableValue)
        Finally
            Obj.Disconnect()
            Obj.Dispose()
        End Try
        ' A DBNull result, for instance when no row matches, comes back as "".
        Return IIf(IsDBNull(_Result), "", _Result)
    End Function

    Private Shared Function ToSqlLiteral(ByVal value As String, ByVal dataType As Type) As String
        Dim number As Decimal
        ' String and Char columns are always quoted. Other types pass through unquoted only when
        ' the value parses as an invariant-culture decimal, so "12.5" stays 12.5 while "1,000" and
        ' "abc" become '1,000' and 'abc'.
        Select Case dataType.ToString
            Case "System.String", "System.Char"
            Case Else
                If Decimal.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, number) Then
                    Return value
                End If
        End Select
        Return "'" & value.Replace("'", "''") & "'"
    End Function

    'a posted value inside a quoted literal of the template has its quotes doubled; elsewhere it goes in
    'as a number only when it is one, else as a quoted literal
    Private Shared Function ToFormLiteral(ByVal preceding As String, ByVal value As String) As String
        If value Is Nothing Then Return ""
        ' An odd count of quotes in the text built so far means a literal is still open. For
        ' example, "name='" has one quote, so only the value's quotes are doubled.
        If (Len(preceding) - Len(Replace(preceding, "'", ""))) Mod 2 = 1 Then Return value.Replace("'", "''")
        ' Passing Decimal forces the numeric-or-quoted choice of ToSqlLiteral.
        Return ToSqlLiteral(value, GetType(Decimal))
    End Function

End Class
