' A script-callable web service that returns menu, model, model-group and field rows as
' DataTables, keyed by a parent id. Each web method clones the schema of the requested table from
' iXmlProvider and then copies in rows chosen by filter strings built from Pid and MenuCode, with
' every value passed through FilterText. For "apmenu", and for "apmodel" with an empty MenuCode,
' the codes of submenus already under Pid become exclusion clauses, so only models not yet placed
' in a submenu match. GetMenusRunTime follows the same steps but also requires codeap='01' and
' isdisplay='1' and reads models through the Programm accessors. A table name matching no case
' returns an empty clone.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO.Path
Imports System.Xml.XPath
Imports System.Text
Imports System.Linq
Imports System.Linq.Enumerable
Imports System.Linq.Queryable
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls

<System.Web.Services.WebService(Namespace:="http://tempuri.example/gen/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ScriptService()> _
<ToolboxItem(False)> _
Public Class gen01m
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Container created in InitializeComponent and released in Dispose.
    ''' </summary>
    Dim components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()

    End Sub

#Region " Code Generated "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' The container is released only on explicit disposal, not during finalization, and the base
    ''' class is always disposed afterwards.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "-Menus-"
    ''' <summary>
    ''' Doubles single quotes so any value can sit inside a quoted literal of a DataTable filter
    ''' expression, turning O'Neil into O''Neil; Nothing and DBNull become an empty string.
    ''' </summary>
    Private Shared Function FilterText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    <WebMethod(EnableSession:=True)> _
<ScriptMethod()> _
    Public Function GetMenus(ByVal TbName As String, ByVal Pid As String, ByVal MenuCode As String) As DataTable
        Dim dt As New DataTable(TbName)
        ' Clone copies columns without rows, so the result has the stored table's schema and
        ' starts empty.
        dt = iXmlProvider.GetDataTable(TbName).Clone
        Dim drs() As DataRow = Nothing
        Select Case TbName
            Case "apmenu"
                Dim filterUsed As String = "pid='" & FilterText(Pid) & "' and apmenucode='" & FilterText(MenuCode) & "'"
                filterUsed = "pid='" & FilterText(Pid) & "'"
                'Exclude submenu has been added already
                drs = iXmlProvider.SelectRecords("apmenu", "pid='" & FilterText(Pid) & "'", "porder asc")
                ' Each existing submenu adds an exclusion; with Pid 5 and submenus A and B the
                ' filter becomes "pid='5' and apmenucode<>'A' and apmenucode<>'B'".
                For Each r As DataRow In drs
                    filterUsed += " and apmenucode<>'" + FilterText(r("code")) + "'"
                Next
                drs = Nothing
                drs = iXmlProvider.SelectRecords("apmodel", filterUsed, "porder asc")
                ' When some model under Pid sits in no submenu, a placeholder row with an empty
                ' code and porder 0 is added first, ahead of the real submenus.
                If drs.Count > 0 Then
                    Dim rNew As DataRow = dt.NewRow
                    rNew("pid") = Pid
                    rNew("name") = iMessage.GetString("none_code")
                    rNew("code") = ""
                    rNew("porder") = "0"
                    dt.Rows.Add(rNew)
                End If
                drs = Nothing
                ' The submenus themselves follow, in porder order.
                drs = iXmlProvider.SelectRecords(TbName, "pid='" & FilterText(Pid) & "'", "porder asc")
                For Each r As DataRow In drs
                    dt.ImportRow(r)
                Next
                drs = Nothing
            Case "apmodel"
                Dim filterUsed As String = "pid='" & FilterText(Pid) & "' and apmenucode='" & FilterText(MenuCode) & "'"
                Dim sortUsed As String = "porder asc"
                ' A given MenuCode keeps only that submenu's models; an empty one keeps models
                ' directly under Pid that belong to no existing submenu.
                If MenuCode = "" Then
                    filterUsed = "pid='" & FilterText(Pid) & "'"
                    'Exclude submenu has been added already
                    drs = iXmlProvider.SelectRecords("apmenu", "pid='" & FilterText(Pid) & "'", "porder asc")
                    For Each r As DataRow In drs
                        filterUsed += " and apmenucode<>'" + FilterText(r("code")) + "'"
                    Next
                    drs = Nothing
                End If
                drs = iXmlProvider.SelectRecords("apmodel", filterUsed, sortUsed)
                For Each r As DataRow In drs
                    dt.ImportRow(r)
                Next
                drs = Nothing
            Case "apmodelg"
                ' Model groups are matched on pgid rather than pid and listed by gid descending.
                drs = iXmlProvider.SelectRecords("apmodelg", "pgid='" & FilterText(Pid) & "'", "gid desc")
                For Each r As DataRow In drs
                    dt.ImportRow(r)
                Next
                drs = Nothing
                ' Every imported row gets the page type of Pid; any exception from the lookup or
                ' the assignment is swallowed, so the rows are still returned.
                Try
                    Dim codept As String = ModularService.GetPageType(Pid)
                    For Each item As DataRow In dt.Rows
                        item("codept") = codept
                    Next
                Catch ex As Exception
                End Try
            Case "apfield"
                ' These two columns are absent from the stored schema and are filled for each row
                ' below.
                dt.Columns.Add(New DataColumn("formtype", GetType(System.String)))
                dt.Columns.Add(New DataColumn("codept", GetType(System.String)))
                Dim filterUsed As String = "gid='" & FilterText(Pid) & "'"
                Dim formtype As String = ModularService.GetFormType(Pid)
                Dim pgid As String = ModularService.GetPgid(Pid)
                Dim codept As String = ModularService.GetPageType(pgid)
                Dim sortUsed As String = "porder asc"
                ' For page types 05, 03, 15 and 08, or form type "g", MenuCode "q" switches the
                ' source to apfieldquery sorted by porderg; every other case reads apfield by
                ' porder.
                If codept = "05" Or codept = "03" Or codept = "15" Or codept = "08" Or formtype = "g" Then
                    drs = iXmlProvider.SelectRecords("apfield", filterUsed, sortUsed)
                    'Dynamic Report
                    If MenuCode = "q" Then
                        sortUsed = "porderg asc"
                        drs = iXmlProvider.SelectRecords("apfieldquery", filterUsed, sortUsed)
                    End If
                Else
                    drs = iXmlProvider.SelectRecords("apfield", filterUsed, sortUsed)
                End If

                For Each r As DataRow In drs
                    dt.ImportRow(r)
                    ' ImportRow appends at the end, so the last row is the one just imported.
                    Dim r1 As DataRow = dt.Rows(dt.Rows.Count - 1)
                    r1("formtype") = formtype
                    r1("codept") = codept
                Next
                drs = Nothing
        End Select
        Return dt
    End Function
    <WebMethod(EnableSession:=True)> _
<ScriptMethod()> _
    Public Function GetMenusRunTime(ByVal TbName As String, ByVal Pid As String, ByVal MenuCode As String) As DataTable
        Dim dt As New DataTable(TbName)
        dt = iXmlProvider.GetDataTable(TbName).Clone
        Dim drs() As DataRow = Nothing
        Select Case TbName
            Case "apmenu"
                ' Both filters here also require codeap='01' and isdisplay='1', which limits the
                ' result to displayed entries.
                Dim filterUsed As String = "pid='" & FilterText(Pid) & "' and apmenucode='" & FilterText(MenuCode) & "' and codeap='01' and isdisplay='1'"
                filterUsed = "pid='" & FilterText(Pid) & "' and codeap='01' and isdisplay='1'"
                'Exclude submenu has been added already
                drs = iXmlProvider.SelectRecords("apmenu", "pid='" & FilterText(Pid) & "'", "porder asc")
                For Each r As DataRow In drs
                    filterUsed += " and apmenucode<>'" + FilterText(r("code")) + "'"
                Next
                drs = Nothing
                ' The placeholder check runs against the program data view, which is disposed once
                ' its count has been read.
                Dim dv As System.Data.DataView = iXmlProvider.GetDataViewProgramm(filterUsed, "porder asc")
                If dv.Count > 0 Then
                    Dim rNew As DataRow = dt.NewRow
                    rNew("pid") = Pid
                    rNew("name") = iMessage.GetString("none_code")
                    rNew("code") = ""
                    rNew("porder") = "0"
                    dt.Rows.Add(rNew)
                End If
                dv.Dispose()
                drs = Nothing
                drs = iXmlProvider.SelectRecords(TbName, "pid='" & FilterText(Pid) & "' ", "porder asc")
                For Each r As DataRow In drs
                    dt.ImportRow(r)
                Next
                drs = Nothing
            Case "apmodel"
                ' With a MenuCode this also drops page types 08, 15, st and 12; the empty-MenuCode
                ' filter below applies no page-type exclusion.
                Dim filterUsed As String = "pid='" & FilterText(Pid) & "' and apmenucode='" & FilterText(MenuCode) & "' and codeap='01' and isdisplay='1' and codept<>'08' and codept<>'15' and codept<>'st' and codept<>'12'"
                Dim sortUsed As String = "porder asc"
                If MenuCode = "" Then
                    filterUsed = "pid='" & FilterText(Pid) & "' and codeap='01' and isdisplay='1'"
                    'Exclude submenu has been added already
                    drs = iXmlProvider.SelectRecords("apmenu", "pid='" & FilterText(Pid) & "'", "porder asc")
                    For Each r As DataRow In drs
                        filterUsed += " and apmenucode<>'" + FilterText(r("code")) + "'"
                    Next
                    drs = Nothing
                End If
                ' Models come from the program table's Select rather than SelectRecords, with the
                ' same filter and sort.
                drs = iXmlProvider.GetDataTableProgramm.Select(filterUsed, sortUsed)
                For Each r As DataRow In drs
                    dt.ImportRow(r)
                Next
                drs = Nothing
        End Select
        Return dt
    End Function
#End Region
End Class
