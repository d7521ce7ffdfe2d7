' Exports configuration records for chosen modules into one XML file that carries its own schema,
' then opens a popup that serves the file. On the first load the page fills a process dropdown and
' a radio list that picks the export kind. Changing the dropdown rebinds the module grid from
' "apmodel". The export handler reads the posted comma-separated "pgid" values and builds empty
' copies of the needed tables from iXmlProvider. It copies the matching rows for each module, then
' adds menus and sets the file name by kind. QuoteFilterValue escapes values placed inside filter
' expressions.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Text
Imports System.Web.HttpUtility
Imports Belneren.Web.Business
Imports System.Web.UI


Public Class gen010104
    Inherits System.Web.UI.Page

#Region " Web 表单设计器生成的代码 "
#Region " Web 表单设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents btn As iBatchToolBar
    Protected WithEvents ILiteral1 As iLiteral
    ''' <summary>
    ''' Process dropdown whose selection filters the module grid through pid_SelectedIndexChanged;
    ''' inside exportprog_Click a local String named pid hides this field.
    ''' </summary>
    Protected WithEvents pid As iDropDownList
    ''' <summary>
    ''' Starts exportprog_Click, which reads the posted "pgid" list rather than anything bound to
    ''' this page's controls.
    ''' </summary>
    Protected WithEvents exportprog As iButton
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Radio list whose value, lowercased with LCase, picks the export kind in each Select Case of
    ''' exportprog_Click, so "Settings" and "settings" act alike.
    ''' </summary>
    Protected WithEvents Code As iRadioButtonList
    ''' <summary>
    ''' Module grid; Page_Load relabels its columns 1 to 3 and pid_SelectedIndexChanged supplies its
    ''' rows.
    ''' </summary>
    Protected WithEvents apmodelGrid As iDataGrid

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ILiteral2 As iLiteral

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用
        '不要用代码编辑器修改它。
        InitializeComponent()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Header texts come from localized strings and are set on every request, postbacks included,
    ''' so the grid always shows them even after rebinding.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        apmodelGrid.Columns(1).HeaderText = iMessage.GetString("GEN01Process_PID")
        apmodelGrid.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_pgname")
        apmodelGrid.Columns(3).HeaderText = iMessage.GetString("GEN01MODELG_PGID")
        apmodelGrid.Attributes("bordercolor") = "#666666"

        ' First-load setup only; the radio items added here persist across postbacks through view
        ' state, so adding them on every load would duplicate them.
        If (Not IsPostBack) Then
            btn.DataSchema = "gen010104"
            btn.UserID = Belneren.Web.Business.Business.Userid
            btn.IsQuery = False
            btn.IsExecute = False
            Dim tmpDV As DataView
            Dim tmpLI As ListItem
            ' Processes are listed in porder order, and the one whose pid is 'GEN' is left out.
            tmpDV = iXmlProvider.GetDataView("approcess", "pid<>'GEN'", "porder asc")
            pid.DataBind(tmpDV, True)
            tmpLI = New ListItem()
            tmpLI.Text = iMessage.GetString("gen010104_settings")
            tmpLI.Value = "settings"
            ' "settings" starts selected, so an export with no explicit choice uses the full
            ' settings kind.
            tmpLI.Selected = True
            Code.Items.Add(tmpLI)

            tmpLI = New ListItem()
            tmpLI.Text = iMessage.GetString("gen010104_help")
            tmpLI.Value = "help"
            Code.Items.Add(tmpLI)
        End If
    End Sub

    ''' <summary>
    ''' Runs in three phases keyed on the same Code value: create empty table copies, fill them once
    ''' per pgid, then add menus and write the file; any exception not caught inside reaches the
    ''' final Catch and cancels the whole export.
    ''' </summary>
    Private Sub exportprog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exportprog.Click
        Try

            ' Split returns a single empty string when "pgid" is missing or empty, so the loop
            ' below still runs once, with "".
            Dim pgids As String() = Split(Request("pgid"), ",")

            Dim dsBelneren As New DataSet
            ' The DataSet name becomes the root element of the written XML.
            dsBelneren.DataSetName = "BelnerenEngine"

            Dim ProcessTable As New DataTable
            Dim ApmodelTable As New DataTable
            Dim ApmodelGTable As New DataTable
            Dim ApmodelGTabTable As New DataTable
            Dim ApfieldTable As New DataTable
            Dim ApfieldquerTable As New DataTable
            Dim ApkeyTable As New DataTable
            Dim ApmenuTable As New DataTable
            Dim AphelpTable As New DataTable
            Dim AptableTable As New DataTable
            Dim AptablefieldsTable As New DataTable
            Dim aplanguagebTable As New DataTable
            ' Holds the process of the current pgid; after the loop it still holds the process of
            ' the last pgid, which the "newspec" menu step uses.
            Dim pid As String = ""
            ' Each distinct process met in the "settings" loop, used later to collect menus for
            ' all of them.
            Dim menuPids As New System.Collections.Generic.List(Of String)

            ' Clone copies columns and constraints but no rows, so each target starts empty with
            ' the source keys in force; a Code value outside the three cases leaves the DataSet
            ' with no tables.
            Select Case LCase(Code.iValue)
                Case "settings"
                    ProcessTable = iXmlProvider.GetDataTable("approcess").Clone
                    ApmodelTable = iXmlProvider.GetDataTable("apmodel").Clone
                    ApmodelGTable = iXmlProvider.GetDataTable("apmodelg").Clone
                    ApmodelGTabTable = iXmlProvider.GetDataTable("apmodelgtab").Clone
                    ApfieldTable = iXmlProvider.GetDataTable("apfield").Clone
                    ApfieldquerTable = iXmlProvider.GetDataTable("apfieldquery").Clone
                    ApkeyTable = iXmlProvider.GetDataTable("apkey").Clone
                    ApmenuTable = iXmlProvider.GetDataTable("apmenu").Clone
                    aplanguagebTable = iXmlProvider.GetDataTable("aplanguageb").Clone
                    dsBelneren.Tables.Add(ProcessTable)
                    dsBelneren.Tables.Add(ApmodelTable)
                    dsBelneren.Tables.Add(ApmodelGTable)
                    dsBelneren.Tables.Add(ApmodelGTabTable)
                    dsBelneren.Tables.Add(ApfieldTable)
                    dsBelneren.Tables.Add(ApfieldquerTable)
                    dsBelneren.Tables.Add(ApkeyTable)
                    dsBelneren.Tables.Add(ApmenuTable)
                    dsBelneren.Tables.Add(aplanguagebTable)
                ' Only aphelp, apmodel, apfield and apfieldquery enter the DataSet here; the last
                ' three are first cut down to a few columns.
                Case "help"
                    ProcessTable = iXmlProvider.GetDataTable("approcess").Clone
                    ApmodelTable = iXmlProvider.GetDataTable("apmodel").Clone
                    ApfieldTable = iXmlProvider.GetDataTable("apfield").Clone
                    ApfieldquerTable = iXmlProvider.GetDataTable("apfieldquery").Clone
                    AphelpTable = iXmlProvider.GetDataTable("aphelp").Clone
                    dsBelneren.Tables.Add(AphelpTable)

                    ' Columns are enumerated from a fresh clone, not from the table being trimmed,
                    ' so Remove never changes the collection the For Each walks; a column stays
                    ' when its lowercase name plus "," occurs in the list, e.g. "hplink" gives
                    ' "hplink," and is kept, while "titlekey" is removed.
                    For Each dc As DataColumn In iXmlProvider.GetDataTable("approcess").Clone.Columns
                        If "pid,hplink,".IndexOf(dc.ColumnName.ToLower + ",") = -1 Then
                            ProcessTable.Columns.Remove(dc.ColumnName)
                        End If
                    Next

                    ' apmodel keeps pgid, pid, playmemo, pgmemo and abortname.
                    For Each dc As DataColumn In iXmlProvider.GetDataTable("apmodel").Clone.Columns
                        If "pgid,pid,playmemo,pgmemo,abortname,".IndexOf(dc.ColumnName.ToLower + ",") = -1 Then
                            ApmodelTable.Columns.Remove(dc.ColumnName)
                        End If
                    Next

                    dsBelneren.Tables.Add(ApmodelTable)

                    ' apfield and apfieldquery keep the same six columns: pgid, pid, gid, fid,
                    ' fieldtip and memo.
                    For Each dc As DataColumn In iXmlProvider.GetDataTable("apfield").Clone.Columns
                        If "pgid,pid,gid,fid,fieldtip,memo,".IndexOf(dc.ColumnName.ToLower + ",") = -1 Then
                            ApfieldTable.Columns.Remove(dc.ColumnName)
                        End If
                    Next

                    dsBelneren.Tables.Add(ApfieldTable)

                    For Each dc As DataColumn In iXmlProvider.GetDataTable("apfieldquery").Clone.Columns
                        If "pgid,pid,gid,fid,fieldtip,memo,".IndexOf(dc.ColumnName.ToLower + ",") = -1 Then
                            ApfieldquerTable.Columns.Remove(dc.ColumnName)
                        End If
                    Next

                    dsBelneren.Tables.Add(ApfieldquerTable)
                ' Nine tables go into the DataSet, and the order of Tables.Add here sets their
                ' order in the XML.
                Case "newspec"
                    ProcessTable = iXmlProvider.GetDataTable("approcess").Clone
                    ApmodelTable = iXmlProvider.GetDataTable("apmodel").Clone
                    ApmodelGTable = iXmlProvider.GetDataTable("apmodelg").Clone
                    ApfieldTable = iXmlProvider.GetDataTable("apfield").Clone
                    ApfieldquerTable = iXmlProvider.GetDataTable("apfieldquery").Clone
                    ApkeyTable = iXmlProvider.GetDataTable("apkey").Clone
                    ApmenuTable = iXmlProvider.GetDataTable("apmenu").Clone

                    dsBelneren.Tables.Add(ProcessTable)
                    dsBelneren.Tables.Add(ApmodelGTable)
                    dsBelneren.Tables.Add(ApfieldTable)
                    dsBelneren.Tables.Add(ApfieldquerTable)
                    dsBelneren.Tables.Add(ApkeyTable)
                    dsBelneren.Tables.Add(ApmenuTable)
                    dsBelneren.Tables.Add(ApmodelTable)
                    AptableTable = iXmlProvider.GetDataTable("aptable").Clone
                    dsBelneren.Tables.Add(AptableTable)
                    AptablefieldsTable = iXmlProvider.GetDataTable("aptablefields").Clone
                    dsBelneren.Tables.Add(AptablefieldsTable)
            End Select


            ' dr, dr2 and drs are shared by every branch and reused as loop variables.
            Dim dr, dr2 As DataRow, ds, drs As DataRow()

            Dim str As String
            For Each str In pgids
                Select Case LCase(Code.iValue)
                    Case "settings"
                        ' GetPid maps the module id to its process; menuPids records each process
                        ' once, even when several pgids share it.
                        pid = DataAccess.ModularService.GetPid(str)
                        If Not menuPids.Contains(pid) Then menuPids.Add(pid)

                        ' A ConstraintException here, as when the cloned key rejects an approcess
                        ' row already imported for an earlier pgid, is swallowed, and the language
                        ' lookup after it is skipped for that pass.
                        Try
                            dr = iXmlProvider.SelectSingleRecord("approcess", pid)

                            ProcessTable.ImportRow(dr)

                            If Not IsDBNull(dr("titlekey")) Then
                                ' Language rows whose lgkey equals the title key; each import has
                                ' its own Try, so a row that fails, such as one already copied for
                                ' another record, is dropped without stopping the rest.
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr("titlekey") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If

                            dr = Nothing
                        Catch ex2 As System.Data.ConstraintException
                        End Try

                        ' This import sits outside any inner Try, so a failure here goes to the
                        ' outer Catch and aborts the export.
                        dr = iXmlProvider.SelectSingleRecord("apmodel", str)

                        ApmodelTable.ImportRow(dr)

                        If Not IsDBNull(dr("titlekey")) Then
                            ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr("titlekey") + "'")
                            For Each drl As DataRow In ds
                                Try
                                    aplanguagebTable.ImportRow(drl)
                                Catch ce As Exception
                                End Try
                            Next

                        End If

                        ' For each group row of the module, up to four language keys (mstring1 to
                        ' mstring4) are followed, then the apkey rows whose parentgid is the
                        ' group's gid and the apmodelgtab rows with that gid.
                        drs = iXmlProvider.SelectRecords("apmodelg", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr2 In drs
                            ApmodelGTable.ImportRow(dr2)

                            If Not IsDBNull(dr2("mstring1")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("mstring1") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("mstring2")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("mstring2") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("mstring3")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("mstring3") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("mstring4")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("mstring4") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If

                            Dim ds2 As DataRow()
                            ds2 = iXmlProvider.SelectRecords("apkey", "parentgid='" & dr2("gid") & "'")
                            For Each drl2 As DataRow In ds2
                                ApkeyTable.ImportRow(drl2)
                            Next

                            Dim ds4 As DataRow()
                            ds4 = iXmlProvider.SelectRecords("apmodelgtab", "gid='" & dr2("gid") & "'")
                            For Each drl4 As DataRow In ds4
                                ApmodelGTabTable.ImportRow(drl4)
                            Next
                        Next

                        ' Field rows each carry up to three title keys, and each non-null one
                        ' pulls its language rows.
                        drs = iXmlProvider.SelectRecords("apfield", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr2 In drs
                            ApfieldTable.ImportRow(dr2)

                            If Not IsDBNull(dr2("titlekey1")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("titlekey1") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("titlekey2")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("titlekey2") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("titlekey3")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("titlekey3") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If

                        Next

                        ' Query-field rows follow the same three-title-key pattern as apfield.
                        drs = iXmlProvider.SelectRecords("apfieldquery", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr2 In drs
                            ApfieldquerTable.ImportRow(dr2)

                            If Not IsDBNull(dr2("titlekey1")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("titlekey1") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("titlekey2")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("titlekey2") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If
                            If Not IsDBNull(dr2("titlekey3")) Then
                                ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr2("titlekey3") + "'")
                                For Each drl As DataRow In ds
                                    Try
                                        aplanguagebTable.ImportRow(drl)
                                    Catch ce As Exception
                                    End Try
                                Next

                            End If

                        Next

                    ' Rows go into the trimmed tables; ImportRow fills target columns by name, so
                    ' values of removed columns are dropped, and no language or process rows are
                    ' gathered.
                    Case "help"
                        ApmodelTable.ImportRow(iXmlProvider.SelectSingleRecord("apmodel", str))

                        drs = iXmlProvider.SelectRecords("apfield", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr2 In drs
                            ApfieldTable.ImportRow(dr2)
                        Next

                        drs = iXmlProvider.SelectRecords("apfieldquery", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr2 In drs
                            ApfieldquerTable.ImportRow(dr2)
                        Next

                        ' Help rows are matched on pgid2, not on pgid.
                        drs = iXmlProvider.SelectRecords("aphelp", "pgid2='" + QuoteFilterValue(str) + "'")
                        For Each dr2 In drs
                            AphelpTable.ImportRow(dr2)
                        Next
                    ' The process row is imported with ConstraintException ignored, as in
                    ' "settings", so several pgids of one process give one row.
                    Case "newspec"
                        pid = DataAccess.ModularService.GetPid(str)
                        Try
                            ProcessTable.ImportRow(iXmlProvider.SelectSingleRecord("approcess", pid))
                        Catch ex2 As System.Data.ConstraintException
                        End Try
                        ApmodelTable.ImportRow(iXmlProvider.SelectSingleRecord("apmodel", str))

                        drs = iXmlProvider.SelectRecords("apmodelg", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr In drs
                            ApmodelGTable.ImportRow(dr)
                        Next

                        drs = iXmlProvider.SelectRecords("apfield", "pgid='" + QuoteFilterValue(str) + "'")
                        For Each dr In drs
                            ApfieldTable.ImportRow(dr)
                        Next

                        ' Each child row supplies a gid for its apkey rows and a tbname that names
                        ' the table definition to include.
                        Dim children As DataRow() = DataAccess.ModularService.GetApChildren(str)
                        For Each ch As DataRow In children
                            drs = iXmlProvider.SelectRecords("apkey", "parentgid='" & ch("gid") & "'")
                            For Each dr In drs
                                ApkeyTable.ImportRow(dr)
                            Next

                            ' Find depends on the primary key cloned from aptable; when two
                            ' children share a tbname, its aptable and aptablefields rows are
                            ' copied only for the first.
                            If AptableTable.Rows.Find(ch("tbname")) Is Nothing Then
                                drs = iXmlProvider.SelectRecords("aptable", "tbid='" & ch("tbname") & "'")
                                For Each dr In drs
                                    AptableTable.ImportRow(dr)
                                Next

                                drs = iXmlProvider.SelectRecords("aptablefields", "tbid='" & ch("tbname") & "'")
                                For Each dr In drs
                                    AptablefieldsTable.ImportRow(dr)
                                Next
                            End If
                        Next

                End Select
            Next

            ' Stays "" for an unknown kind, giving a file name that starts with "_".
            Dim filename As String = ""


            Select Case LCase(Code.iValue)
                Case "settings"
                    ' Menus come from every process of the modules handled in the loop.
                    For Each menuPid As String In menuPids
                    ' Menus of every collected process, not just the last one, along with their
                    ' title language rows.
                    drs = iXmlProvider.SelectRecords("apmenu", "pid='" + QuoteFilterValue(menuPid) + "'")
                    For Each dr In drs
                        ApmenuTable.ImportRow(dr)

                        If Not IsDBNull(dr("titlekey")) Then
                            ds = iXmlProvider.SelectRecords("aplanguageb", "lgkey='" + dr("titlekey") + "'")
                            For Each drl As DataRow In ds
                                Try
                                    aplanguagebTable.ImportRow(drl)
                                Catch ce As Exception
                                End Try
                            Next

                        End If
                    Next
                    Next

                    filename = "export"
                Case "help"
                    filename = "exportHelp"
                Case "newspec"
                    ' Menus come only from pid, which after the loop is the process of the last
                    ' pgid in the list.
                    drs = iXmlProvider.SelectRecords("apmenu", "pid='" + QuoteFilterValue(pid) + "'")
                    For Each dr In drs
                        ApmenuTable.ImportRow(dr)
                    Next

                    filename = "exportSpec"
            End Select

            drs = Nothing

            ' The stamp has one-second resolution, so two exports of the same kind within one
            ' second share a name and the later write replaces the earlier file.
            filename = filename + "_" + Now.ToString("yyyyMMddHHmmss")
            ' Written to common/tmp under the page folder's parent; WriteSchema embeds the XSD, so
            ' reading the file back restores its tables, columns and constraints.
            dsBelneren.WriteXml(Server.MapPath("../") + "/common/tmp/" + filename + ".xml", XmlWriteMode.WriteSchema)

            Dim myScript As String = "<script language='javascript'>" + vbCr
            ' Opens exportwindow.aspx in a small popup, passing the file name in the query string.
            myScript += "window.open('../common/exportwindow.aspx?name=" + filename + ".xml','','height=200,width=500,resizable=yes,scrollbars=yes,status=no,toolbar=no,menubar=no,location=no');" + vbCr
            myScript += "</script>"

            ' Registration uses the type String and the key "SaveReport"; a second registration
            ' with the same pair on one page renders once.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(System.String), "SaveReport", myScript)

            msg.Text = "Export Success!"
        Catch se As Exception
            ' The exception text goes straight into the response ahead of the page markup, and no
            ' popup script is registered.
            Response.Write(se.Message)
            msg.Text = "Export failure"
        End Try
    End Sub

    ''' <summary>
    ''' An empty selection means no filter, so every module is listed, sorted by pid and then
    ''' porder.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim xid As String
        Dim DV As DataView
        If pid.iValue = "" Then
            xid = ""
        Else
            xid = "pid='" + QuoteFilterValue(pid.iValue) + "'"
        End If
        DV = iXmlProvider.GetDataView("apmodel", xid, "pid,porder asc")
        apmodelGrid.DataSource = DV
        apmodelGrid.DataBind()
    End Sub

    ''' <summary>
    ''' Doubles single quotes for filter literals, e.g. a'b becomes a''b and reads back as a'b
    ''' inside 'a''b'; Convert.ToString turns Nothing into "".
    ''' </summary>
    Private Shared Function QuoteFilterValue(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
