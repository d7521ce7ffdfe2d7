' Reads page-model metadata from the apmodelg, apmodel, apfield, apfieldquery, approcess and
' apmenu tables through iXmlProvider, and maps program-type codes to handler pages, PageType
' values, localized names and control type names. Most gid-based getters first resolve the gid's
' pgid with GetPgid, which tries the store-scoped row and then the base row, and then read the
' run-time row scoped by that pgid. Most lookups throw an Exception naming the key when a row is
' missing, while GetNextPage, GetGids, GetApChildren and GetApModel can instead hand back an empty
' or Nothing result. The DataView getters overwrite name columns with titles from
' iMessage.GetTitle before returning the view. Every member is Shared and the class keeps no state
' of its own.
Imports System.Collections.Specialized
Imports System.Web
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Namespace DataAccess
Public Class ModularService

    ''' <summary>
    ''' Two lookups per call: GetPgid maps the gid to its pgid and throws its own message if the gid
    ''' is unknown, then the run-time apmodelg row is read under that pgid. The exception below is
    ''' therefore reached only when the gid resolves to a pgid but no run-time row matches.
    ''' </summary>
    Public Shared Function GetTableName(ByVal gid As String) As String
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", GetPgid(gid), gid)

        If dataRow Is Nothing Then
            Throw New Exception("Can't find the TableName with " & gid & " in apmodelg table")
        Else
            ' The column value is converted to String implicitly, so a DBNull tbname raises an
            ' InvalidCastException here rather than returning an empty string.
            Return dataRow("tbname")
        End If
    End Function

#Region "Base Get"

    ''' <summary>
    ''' Maps a program-type code to its handler page, and several codes share a page: "05", "15",
    ''' "st" and "22" all give pghandler.aspx, and "11", "12", "14", "17", "20" and "21" all give
    ''' pghandle7.aspx. A code not listed falls to the empty Case Else and returns the initial empty
    ''' string.
    ''' </summary>
    Public Shared Function GetPgHandle(ByVal codept As String) As String
        Dim pgHandle As String = ""
        Select Case codept
            Case "01"
                pgHandle = "pghandle1.aspx"
            Case "02"
                pgHandle = "pghandle2.aspx"
            Case "03"
                pgHandle = "pghandleb.aspx"
            Case "04"
                pgHandle = "pghandles.aspx"
            Case "05", "15", "st", "22"
                pgHandle = "pghandler.aspx"
            Case "06"
                pgHandle = "pghandle3.aspx"
            Case "07"
                pgHandle = "pghandle4.aspx"
            Case "08"
                pgHandle = "pghandlers.aspx"
            Case "09"
                pgHandle = "pghandle5.aspx"
            Case "10"
                pgHandle = "pghandle6.aspx"
            Case "11", "14", "20", "21"
                pgHandle = "pghandle7.aspx"
            Case "13", "16", "18"
                pgHandle = "pghandle9.aspx"
            Case "17", "12"
                pgHandle = "pghandle7.aspx"
            Case "19"
                pgHandle = "pghandle19.aspx"
            Case Else

        End Select
        Return pgHandle
    End Function

    '取得程序類別Dt
    Public Shared Function ReturnCodePtDataTable() As DataTable
        Dim dt As New DataTable("CodePT")
        dt.Columns.Add(New DataColumn("code", GetType(System.String)))
        dt.Columns.Add(New DataColumn("name", GetType(System.String)))
        Dim nr As DataRow = Nothing
        ' Rows come out in this order, starting with 14, and only these fourteen codes appear, so
        ' codes such as 02, 06 or 13 that GetPgHandle handles get no row. Each name uses a key
        ' built by concatenation; for example, code "09" reads GEN01Model_codept09.
        For Each codept As String In Split("14,19,11,17,12,01,09,03,04,05,15,08,20,21", ",")
            nr = dt.NewRow()
            nr("code") = codept
            nr("name") = iMessage.GetString("GEN01Model_codept" & codept)
            dt.Rows.Add(nr)
        Next
        Return dt
    End Function

    '返回頁面類型
    Public Shared Function ReturnPageType(ByVal pgid As String, Optional ByVal CodePT As String = "") As PageType
        ' An empty CodePT is looked up from apmodel through GetPageType. That call sits outside
        ' the Try, so an unknown pgid still throws to the caller.
        If CodePT = "" Then
            CodePT = GetPageType(pgid)
        End If
        Try
            ' A numeric code converts directly, so "05" becomes PageType 5. A non-numeric code
            ' such as "st" makes CInt throw, and the Catch turns that into PageType 0.
            Return CType(CInt(CodePT), PageType)
        Catch ex As Exception
            Return CType(0, PageType)
        End Try
    End Function

    '返回組件類型字典
    Public Shared Function ReturnControlTypeNV() As NameValueCollection
        ' Keys are two-digit control codes, and "07" is absent, so looking it up returns Nothing.
        ' The collection keeps insertion order, so "12" is enumerated right after "03".
        Dim nv As New NameValueCollection
        nv.Add("01", "TextBox")
        nv.Add("02", "CheckBox")
        nv.Add("03", "DropDownList")
        nv.Add("12", "DropDownInput")
        nv.Add("04", "RadioButtonList")
        nv.Add("05", "Area")
        nv.Add("06", "NullCtrl")
        nv.Add("08", "Label")
        nv.Add("09", "ListBox")
        nv.Add("10", "ScriptButton")
        nv.Add("11", "SelectForm")
        nv.Add("13", "SqlButton")
        nv.Add("14", "imagePreview")
        nv.Add("15", "iSelectDate")
        nv.Add("16", "ImportButton")
        nv.Add("17", "HtmlEditor")
        Return nv
    End Function


#Region "获取頁面pgid"

    '获取頁面pid
    Public Shared Function GetPid(ByVal pgid As String) As String
        ' Returns the pid column of the row GetApModel finds. It differs from GetPageType only in
        ' the column read and the message.
        Dim dataRow As DataRow = GetApModel(pgid)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the Pid by " & pgid & " in apmodel table")
        Else
            Return dataRow("pid")
        End If
    End Function

    '获取頁面pgid
    Public Shared Function GetPgid(ByVal gid As String) As String
        ' Tries the store-scoped apmodelg row first, passing an empty string as the third argument
        ' where GetApModel passes the application id, then falls back to the base apmodelg table.
        ' Every gid-based getter in this class calls this first, so an unknown gid surfaces with
        ' this message rather than theirs.
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordStore("apmodelg", gid, "")
        If dataRow Is Nothing Then
            dataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid)
        End If
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the Pgid with " & gid & " in apmodelg table")
        Else
            Return dataRow("pgid")
        End If
    End Function

    '获取頁面gid
    Public Shared Function GetGid(ByVal pgid As String, ByVal formtype As String) As String
        ' The run-time apmodelg rows under pgid are filtered on pgid and formtype, and only the
        ' first match is used. If several rows share the pair, the order the provider returns
        ' decides which gid comes back.
        Dim dataRow() As DataRow = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid, "pgid='" & pgid & "' and formtype='" & formtype & "'")
        ' Both Nothing and an empty match raise this message.
        If dataRow Is Nothing OrElse dataRow.Length = 0 Then
            Throw New Exception("Can't find the Gid with pgid='" & pgid & "' and formtype='" & formtype & "' in apmodelg table")
        Else
            Return dataRow(0)("gid")
        End If
    End Function

    ' 获取頁面gid
    Public Shared Function GetGids(ByVal pgid As String, ByVal formtype As String) As List(Of String)
        ' Unlike GetGid, an empty match does not throw; only a Nothing result raises the
        ' exception. Otherwise the list holds every matching gid, possibly none.
        Dim dataRow() As DataRow = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid, "pgid='" & pgid & "' and formtype='" & formtype & "'")
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the Gid with pgid='" & pgid & "' and formtype='" & formtype & "' in apmodelg table")
        Else
            Dim gids As New List(Of String)
            For Each dr As DataRow In dataRow
                gids.Add(dr("gid"))
            Next
            Return gids
        End If
    End Function
#End Region


    '获取頁面formtype
    Public Shared Function GetFormType(ByVal gid As String) As String
        ' Uses the same two-step lookup as GetTableName and returns the formtype column.
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", GetPgid(gid), gid)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the FormType with " & gid & " in apmodelg table")
        Else
            Return dataRow("formtype")
        End If
    End Function

    '获取頁面codept
    Public Shared Function GetPageType(ByVal pgid As String) As String
        ' Gives the codept string that ReturnPageType converts to a PageType and that GetPgHandle
        ' maps to a handler page.
        Dim dataRow As DataRow = GetApModel(pgid)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the PageTypes with " & pgid & " in apmodel table")
        Else
            Return dataRow("codept")
        End If
    End Function

    '获取頁面codeap
    Public Shared Function GetApplicatioType(ByVal gid As String) As String
        ' Uses the same two-step lookup as GetTableName and returns the codeap column.
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", GetPgid(gid), gid)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the ApplicatioType with " & gid & " in apmodel table")
        Else
            Return dataRow("codeap")
        End If
    End Function

    '获取子頁面
    Public Shared Function GetApChildren(ByVal pgid As String) As DataRow()
        ' Returns every run-time apmodelg row whose pgid matches. No match gives an empty array,
        ' and only a Nothing result throws.
        Dim dataRow() As DataRow = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid, "pgid='" & pgid & "'")
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the Children with the parent ID:" & pgid & " in apmodelg table")
        Else
            Return dataRow
        End If
    End Function


    '获取下一頁面
    Public Shared Function GetNextPage(ByVal pgid As String, ByVal filterExpression As String) As String
        ' The caller supplies the whole filter, which is applied to the run-time apmodelg rows
        ' under pgid. The first matching row's gid is returned, or an empty string when nothing
        ' matches, and only a Nothing result throws.
        Dim dataRow() As DataRow = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid, filterExpression)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the Children with the parent ID:" & filterExpression & " in apmodelg table")
        Else
            If dataRow.Length > 0 Then
                Return dataRow(0)("gid")
            Else
                Return ""
            End If
        End If
    End Function


    '获取父頁面gid
    Public Shared Function GetParentPage(ByVal gid As String) As String
        ' Uses the same two-step lookup as GetTableName and returns the parentpage column.
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", GetPgid(gid), gid)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the ApplicatioType with " & gid & " in apmodel table")
        Else
            Return dataRow("parentpage")
        End If
    End Function
    '获取頁面formpage
    Public Shared Function GetFormPage(ByVal gid As String) As String
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", GetPgid(gid), gid)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the ApplicatioType with " & gid & " in apmodelg table")
        Else
            ' Convert.ToString turns a DBNull formpage into an empty string, so this getter does
            ' not fail on a null column the way the implicit conversions in its siblings do.
            Return Convert.ToString(dataRow("formpage"))
        End If
    End Function
    '获取 ApModel Record by pgid
    Public Shared Function GetApModel(ByVal pgid As String) As DataRow
        ' Unlike the other getters, this returns Nothing when pgid is absent. GetPid and
        ' GetPageType turn that into an exception.
        ' The store's row, else the base row, as SelectDataRowProgramm looks them up (which throws when both miss).
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordStore("apmodel", pgid, iUserInfo.ApplicationId)
        If dataRow Is Nothing Then dataRow = iXmlProvider.SelectSingleRecord("apmodel", pgid)
        Return dataRow
    End Function
    '获取 apfield Records by filterExpression
    Public Shared Function GetApfield(ByVal pgid As String, ByVal filterExpression As String) As DataRow()
        ' Filters the run-time apfield rows under pgid with the caller's expression. An empty
        ' array is returned as is, and only Nothing throws.
        Dim dataRow() As DataRow = iXmlProvider.SelectRecordsRunTime("apfield", pgid, filterExpression)
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the Children with the DataRow:" & filterExpression & " in apfield table")
        Else
            Return dataRow
        End If
    End Function


    '获取单个Field 定义記錄
    Public Shared Function GetFieldType(ByVal Gid As String, ByVal Fid As String) As String
        ' apfield rows are keyed by the pair {Fid, Gid}, in that order, under the pgid resolved
        ' from Gid. This getter and the next two share that lookup and differ only in the column
        ' returned: codeft, fieldtype or definedf.
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apfield", GetPgid(Gid), New String() {Fid, Gid})
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the FieldType with '" & Gid & "' and '" & Fid & "' in apfield table")
        Else
            Return dataRow("codeft")
        End If
    End Function
    Public Shared Function GetFieldTypeA(ByVal Gid As String, ByVal Fid As String) As String
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apfield", GetPgid(Gid), New String() {Fid, Gid})
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the FieldType with '" & Gid & "' and '" & Fid & "' in apfield table")
        Else
            Return dataRow("fieldtype")
        End If
    End Function
    Public Shared Function GetDefineDF(ByVal Gid As String, ByVal Fid As String) As String
        Dim dataRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apfield", GetPgid(Gid), New String() {Fid, Gid})
        If dataRow Is Nothing Then
            Throw New Exception("Can't find the FieldType with '" & Gid & "' and '" & Fid & "' in apfield table")
        Else
            Return dataRow("definedf")
        End If
    End Function
#End Region

#Region "Base Get (DataView)"


    '获取 ApModel DataView by filterExpression
    Public Shared Function GetDataViewProject(ByVal filterExpression As String) As DataView
        ' Same as the two-argument overload with an empty sort string.
        Return GetDataViewProject(filterExpression, "")
    End Function
    '获取 ApModel DataView by filterExpression
    Public Shared Function GetDataViewProject(ByVal filterExpression As String, ByVal sort As String) As DataView
        ' Each row's name is replaced with iMessage.GetTitle(titlekey, name), passing the stored
        ' name as the second argument. The edit goes through the DataRowView into the rows the
        ' view wraps, not into a detached copy.
        Dim dataView As DataView = iXmlProvider.GetDataView("approcess", filterExpression, sort)
        For Each drv As DataRowView In dataView
            drv("name") = iMessage.GetTitle(drv("titlekey"), drv("name"))
        Next
        Return dataView
    End Function
    '获取 ApModel DataView by filterExpression
    Public Shared Function GetDataViewProgram(ByVal filterExpression As String) As DataView
        Return GetDataViewProgram(filterExpression, "")
    End Function
    '获取 ApModel DataView by filterExpression
    Public Shared Function GetDataViewProgram(ByVal filterExpression As String, ByVal sort As String) As DataView
        ' Applies the same title substitution as GetDataViewProject to apmodel rows.
        Dim dataView As DataView = iXmlProvider.GetDataView("apmodel", filterExpression, sort)
        For Each drv As DataRowView In dataView
            drv("name") = iMessage.GetTitle(drv("titlekey"), drv("name"))
        Next
        Return dataView
    End Function
    '获取 ApMenu DataView by filterExpression
    Public Shared Function GetDataViewSubMenu(ByVal filterExpression As String) As DataView
        Return GetDataViewSubMenu(filterExpression, "")
    End Function
    '获取 ApMenu DataView by filterExpression
    Public Shared Function GetDataViewSubMenu(ByVal filterExpression As String, ByVal sort As String) As DataView
        ' Applies the same title substitution to apmenu rows.
        Dim dataView As DataView = iXmlProvider.GetDataView("apmenu", filterExpression, sort)
        For Each drv As DataRowView In dataView
            drv("name") = iMessage.GetTitle(drv("titlekey"), drv("name"))
        Next
        Return dataView
    End Function

    '获取 apfield DataView (含該表域) by filterExpression 
    Public Shared Function GetDataViewFields(ByVal filterExpression As String) As DataView
        Return GetDataViewFields(filterExpression, "")
    End Function

    '获取 apfield DataView (含該表域) by filterExpression 
    Public Shared Function GetDataViewFields(ByVal filterExpression As String, ByVal sort As String) As DataView
        ' Localizes two names per row: fname from titlekey1 and fnameg from titlekey2.
        Dim dataView As DataView = iXmlProvider.GetDataView("apfield", filterExpression, sort)
        For Each drv As DataRowView In dataView
            drv("fname") = iMessage.GetTitle(drv("titlekey1"), drv("fname"))
            drv("fnameg") = iMessage.GetTitle(drv("titlekey2"), drv("fnameg"))
        Next
        Return dataView
    End Function

    '获取 apfieldquery DataView (含該表域) by filterExpression
    Public Shared Function GetDataViewFieldsQuery(ByVal filterExpression As String) As DataView
        Return GetDataViewFieldsQuery(filterExpression, "")
    End Function

    '获取 apfieldquery DataView (含該表域) by filterExpression
    Public Shared Function GetDataViewFieldsQuery(ByVal filterExpression As String, ByVal sort As String) As DataView
        ' Applies the same two-column substitution as GetDataViewFields to apfieldquery rows.
        Dim dataView As DataView = iXmlProvider.GetDataView("apfieldquery", filterExpression, sort)
        For Each drv As DataRowView In dataView
            drv("fname") = iMessage.GetTitle(drv("titlekey1"), drv("fname"))
            drv("fnameg") = iMessage.GetTitle(drv("titlekey2"), drv("fnameg"))
        Next
        Return dataView
    End Function
#End Region

End Class
End Namespace
