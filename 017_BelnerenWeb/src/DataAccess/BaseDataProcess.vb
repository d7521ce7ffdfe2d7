Imports System.Collections.Specialized
Imports Belneren.Web.UI.WebControls

Namespace DataAccess
    ''' <summary>
    ''' Base of the processes that DbSelector.GetDbProcess returns: record insert, update, query and
    ''' delete from a form (Table or iPanel) or from name/value pairs, driven by the table schema.
    ''' </summary>
    Public MustInherit Class BaseDataProcess

        Public MustOverride Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String
        Public MustOverride Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)
        Public MustOverride Sub db_Delete(ByVal FieldValues As NameValueCollection, ByVal _GID As String)

        Public MustOverride Function db_Insert(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
        Public MustOverride Function db_Update(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
        Public MustOverride Function db_Query(ByVal FieldValues As iPanel, ByVal _GID As String, ByVal _KeyValues As NameValueCollection) As NameValueCollection()
        Public MustOverride Sub db_Delete(ByVal FieldValues As iPanel, ByVal _GID As String)

        Public MustOverride Function NV_Insert(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Insert(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Update(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Update(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As NameValueCollection, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Update(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Delete(ByVal WhereKeysAndValues As NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Delete(ByVal WhereKeysAndValues As NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean

        Public MustOverride Function DB_SaveDataTable(ByVal FieldValues As DataTable, Optional ByVal _TableName As String = "") As String
        Public MustOverride Function DB_SaveDataTable(ByVal FieldValues As DataTable, ByVal dbCommand As IDbCommand, Optional ByVal _TableName As String = "") As String

        ''' <summary>
        ''' The before/after insert, update and delete hooks (bi, ai, bu, au, bd, ad) of a gid, run on
        ''' the caller's command.
        ''' </summary>
        Protected Sub DB_Behavior(ByVal dbCommand As IDbCommand, ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String, ByVal OperationType As String, Optional ByVal dtSchema As DataTable = Nothing)
            RunBehavior(dbCommand, FieldValues, Nothing, _GID, OperationType)
        End Sub

        Protected Sub DB_Behavior(ByVal dbCommand As IDbCommand, ByVal FieldValues As NameValueCollection, ByVal _GID As String, ByVal OperationType As String, Optional ByVal dtSchema As DataTable = Nothing)
            RunBehavior(dbCommand, Nothing, FieldValues, _GID, OperationType)
        End Sub

        Protected Sub DB_Behavior(ByVal dbCommand As IDbCommand, ByVal FieldValues As iPanel, ByVal _GID As String, ByVal OperationType As String, Optional ByVal dtSchema As DataTable = Nothing)
            RunBehavior(dbCommand, FieldValues, Nothing, _GID, OperationType)
        End Sub

        ''' <summary>
        ''' The before hooks check the condition that apmodelg holds for the gid, as ConSave does:
        ''' "bi" addcondition, "bu" editcondition, "bd" delcondition. The condition is SQL whose
        ''' @@fid#r@@ takes the record's value of fid (outside a quoted literal, quoted unless it is a
        ''' number) and @@key#s@@ the signed-in user's value. It runs on the caller's command, inside its
        ''' transaction. A result "0" stops the save with the standard message and any other result but
        ''' "1" or empty stops it with that text. A gid without a
        ''' condition runs nothing. The after hooks ("ai", "au", "ad") run nothing here: the after
        ''' Behaviors of apmodelg (insertsql, deletesql) are database triggers that gen01modelg makes.
        ''' </summary>
        Private Sub RunBehavior(ByVal dbCommand As IDbCommand, ByVal Container As System.Web.UI.Control, ByVal Values As NameValueCollection, ByVal _GID As String, ByVal OperationType As String)
            Dim ConditionColumn, FailMessage, Condition, RealSQL, RetValue As String
            Select Case OperationType
                Case "bi"
                    ConditionColumn = "addcondition"
                    FailMessage = "不符合新增條件,不能新增!"
                Case "bu"
                    ConditionColumn = "editcondition"
                    FailMessage = "不符合修改條件,不能修改!"
                Case "bd"
                    ConditionColumn = "delcondition"
                    FailMessage = "不符合刪除條件,不能刪除!"
                Case Else
                    Exit Sub
            End Select
            If String.IsNullOrEmpty(_GID) Then Exit Sub

            Dim Dr As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(_GID), _GID)
            If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains(ConditionColumn) Then Exit Sub
            If IsDBNull(Dr(ConditionColumn)) Then Exit Sub
            Condition = CType(Dr(ConditionColumn), String)
            If Trim(Condition) = "" Then Exit Sub

            RealSQL = ""
            For Each str As String In Split(Condition, "@@")
                If str.ToLower.EndsWith("#r") Then
                    Dim FieldValue As String = Replace(GetFieldValue(Container, Values, Split(str, "#")(0)), "'", "''")
                    ' Outside a quoted literal of the condition the value goes in bare only as a number.
                    If (Len(RealSQL) - Len(Replace(RealSQL, "'", ""))) Mod 2 = 0 AndAlso Not Decimal.TryParse(FieldValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                        FieldValue = "'" & FieldValue & "'"
                    End If
                    RealSQL &= FieldValue
                ElseIf str.ToLower.EndsWith("#s") Then
                    RealSQL &= GetUserValue(Split(str, "#")(0))
                ElseIf str <> "" Then
                    RealSQL &= str
                End If
            Next

            If dbCommand Is Nothing Then
                Dim dp As BaseDataProvider = DbSelector.GetDbClass()
                Try
                    RetValue = Convert.ToString(dp.ExecuteScalar(RealSQL))
                Finally
                    dp.Disconnect()
                    dp.Dispose()
                End Try
            Else
                If dbCommand.Connection.State = ConnectionState.Closed Then
                    dbCommand.Connection.Open()
                End If
                dbCommand.CommandText = RealSQL
                RetValue = Convert.ToString(dbCommand.ExecuteScalar())
            End If
            RetValue = Trim(RetValue)

            If RetValue = "0" Then
                Throw New Exception(FailMessage)
            ElseIf RetValue <> "" And RetValue <> "1" Then
                Throw New Exception(RetValue)
            End If
        End Sub

        ''' <summary>
        ''' The record's value of a field: from the name/value pairs, or from the control with that ID
        ''' in the form. A field the record does not hold gives empty text.
        ''' </summary>
        Private Shared Function GetFieldValue(ByVal Container As System.Web.UI.Control, ByVal Values As NameValueCollection, ByVal Fid As String) As String
            If Values IsNot Nothing Then
                Return Convert.ToString(Values(Fid))
            End If
            Dim ctl As iWebControl = FindField(Container, Fid)
            If ctl Is Nothing Then
                Return ""
            End If
            Return ctl.iValue
        End Function

        ''' <summary>
        ''' The signed-in user's value for @@key#s@@: the user, company and group fields named in
        ''' SystemSettings, and the store as applicationid, storeid or apid.
        ''' </summary>
        Private Shared Function GetUserValue(ByVal Key As String) As String
            Dim tmpkey As String = LCase(Key)
            If tmpkey = LCase(Utility.SystemSettings.UserField) Then
                Return iUserInfo.Userid
            ElseIf tmpkey = LCase(Utility.SystemSettings.CompField) Then
                Return iUserInfo.Compid
            ElseIf tmpkey = LCase(Utility.SystemSettings.GroupField) Then
                Return iUserInfo.Groupid
            ElseIf tmpkey = "applicationid" OrElse tmpkey = "storeid" OrElse tmpkey = "apid" Then
                Return iUserInfo.ApplicationId
            End If
            Return ""
        End Function

        ''' <summary>
        ''' The control whose ID is the column name. PostgreSQL gives unquoted names in lower case,
        ''' so when FindControl misses, the controls inside Container are searched by ID without
        ''' regard to case: column "userid" finds the control "UserID".
        ''' </summary>
        Protected Shared Function FindField(ByVal Container As System.Web.UI.Control, ByVal ID As String) As iWebControl
            Dim ctl As System.Web.UI.Control = Container.FindControl(ID)
            If ctl Is Nothing Then
                ctl = FindControlIgnoreCase(Container, ID)
            End If
            Return ctl
        End Function

        Private Shared Function FindControlIgnoreCase(ByVal Container As System.Web.UI.Control, ByVal ID As String) As System.Web.UI.Control
            For Each child As System.Web.UI.Control In Container.Controls
                If String.Compare(child.ID, ID, True) = 0 Then
                    Return child
                End If
                If child.HasControls Then
                    Dim found As System.Web.UI.Control = FindControlIgnoreCase(child, ID)
                    If found IsNot Nothing Then
                        Return found
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets every control in keyHash read-only, then clears the table.
        ''' </summary>
        Protected Shared Sub SetReadOnly(ByRef keyHash As Hashtable)
            Dim myEnum As IDictionaryEnumerator = keyHash.GetEnumerator
            While (myEnum.MoveNext())
                Dim wc As iWebControl = myEnum.Entry.Value
                wc.ReadOnly = True
            End While
            keyHash.Clear()
        End Sub
    End Class
End Namespace
