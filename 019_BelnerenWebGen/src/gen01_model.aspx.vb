' Edits one record of the "gen01model" schema whose fields sit in panel1, with the btn toolbar
' driving save and delete. On first load it fills the codeap list and binds pid, then either loads
' an existing record from the query string or starts a new one dated today, using the pid kept in
' session. Loading also reads the "apmodelg" rows for the current pgid to fill tbnamem and
' tbnames. Session keys gen01_pid and gen01_pgid carry pid and pgid between requests, and oPid
' keeps the pid as loaded so a later save can tell whether it changed. Saving writes the main
' record, passes the settings to AddApmodeg, pushes pid down the child rows and points the left
' frame at a list page.
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Imports System.Text
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Gen.Business

<System.ComponentModel.LicenseProvider(GetType(BelnerenGenLicenseProvider))>
Partial Public Class gen01model
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set during Init from LicenseManager.IsValid, which consults the provider named in the class
    ''' attribute.
    ''' </summary>
    Private _licensed As Boolean
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._licensed = System.ComponentModel.LicenseManager.IsValid(GetType(gen01model))
    End Sub

    ''' <summary>
    ''' Init fires before Load, so the license check finishes before page_Load runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '-----------------------------------------------
        Dim str As String
        ' All setup runs only on the first request; on postbacks the controls keep their values
        ' from view state.
        If IsPostBack = False Then
            btn.DataSchema = "gen01model"
            Global.Belneren.Web.Business.AccessRight.SetUserRight(btn)
            '-----------------------------
            Dim li As New System.Web.UI.WebControls.ListItem
            ' Two fixed choices with values "01" and "02", their text taken from message
            ' resources.
            li.Text = iMessage.GetString("GEN01Model_codepa01")
            li.Value = "01"
            codeap.Items.Add(li)
            li = New System.Web.UI.WebControls.ListItem
            li.Text = iMessage.GetString("GEN01Model_codepa02")
            li.Value = "02"
            codeap.Items.Add(li)

            ' pid is bound before either branch so both branches can set or read pid.iValue.
            pid.DataBind(iXmlProvider.GetDataView("approcess", Nothing, "porder asc"), True)
            ' Any npg other than "newload", including no npg at all, loads an existing record.
            If Request.QueryString("npg") <> "newload" Then
                Dim dr As DataRow = iXmlProcess.db_Query(panel1, btn.DataSchema, Request.QueryString)
                Try
                    ' apmenucode's items depend on pid, so they are rebound after db_Query fills
                    ' pid, and then the stored code is selected. Single quotes are doubled so pid
                    ' fits inside the filter literal, e.g. O'K becomes 'O''K'. Any failure here,
                    ' such as a missing row, is swallowed and leaves the list unselected.
                    apmenucode.DataBind(iXmlProvider.GetDataView("apmenu", "pid='" & Replace(pid.iValue, "'", "''") & "'", "porder asc"), True)
                    apmenucode.iValue = CStr(dr("apmenucode"))
                Catch ex As Exception
                End Try

                '------------------------------------
                Dim drga() As DataRow = iXmlProvider.SelectRecords("apmodelg", "pgid='" & Replace(pgid.iValue, "'", "''") & "'", "gid asc")
                Dim dsx As DataRow
                For Each dsx In drga
                    ' Rows with formtype "bg" or "bf" name the detail table and any other formtype
                    ' names the main table; if several rows match, the last one in gid order wins.
                    If dsx("formtype") = "bg" Or dsx("formtype") = "bf" Then '主表為明細表
                        tbnames.iValue = dsx("tbname")
                    Else
                        tbnamem.iValue = dsx("tbname")
                    End If
                Next
                ' The two detail sections are shown only when a detail table was found.
                If tbnames.iValue <> "" Then
                    str = "<script language='javascript'>" & vbCrLf
                    str = str & "Tablebs.style.display='block';" & vbCrLf '開啟節點
                    str = str & "Tablebsa.style.display='block';" & vbCrLf '開啟節點
                    str = str & "</script>" & vbCrLf
                    ' Every script on this page is registered under the same type and key
                    ' "closed", so only one can be registered per request.
                    Page.ClientScript.RegisterStartupScript(GetType(String), "closed", str)
                End If
                '----------------------------------
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                ' Hidden copy of the pid as loaded, compared with the current pid when an edit is
                ' saved.
                oPid.Value = pid.iValue
            Else
                ddate.iValue = iDateFunctions.Today
                pid.iValue = CStr(Session("gen01_pid"))

                apmenucode.DataBind(iXmlProvider.GetDataView("apmenu", "pid='" & Replace(pid.iValue, "'", "''") & "'", "porder asc"), True)

            End If

        End If
    End Sub

    Private Sub AddPgid()
        ' Runs only after the main insert has succeeded, because a failed db_Insert jumps straight
        ' to the Catch.
        Business.AddApmodeg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue, 0)
    End Sub

    Private Sub EditPgid()
        Business.AddApmodeg.EditPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue)
    End Sub

    Private Sub pid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles pid.SelectedIndexChanged
        Dim codex As String = ""
        apmenucode.DataBind(iXmlProvider.GetDataView("apmenu", "pid='" & Replace(pid.iValue, "'", "''") & "'", "porder asc"), True)
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
        Dim str As String
        Dim Url As String = "apmodelg"
        Dim dr As DataRow
        ' Only Save and ConfirmDel are handled; any other button does nothing here.
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(panel1, btn.DataSchema)
                        AddPgid()
                        ' On success the page switches to Edit mode, so later saves update; on
                        ' failure it stays in Add mode.
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)

                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                    ' The session is updated even if the insert failed.
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                    '寫入設定
                ElseIf btn.PgMode = PageMode.Edit Then
                    Dim drm As DataRow
                    Try
                        ' If db_Update throws, drm stays Nothing and the child updates below are
                        ' skipped.
                        drm = iXmlProcess.db_Update(panel1, btn.DataSchema)
                        EditPgid()
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try
                    If drm IsNot Nothing Then
                        '連動 UPDATE 子檔
                        Dim drChild() As DataRow = drm.GetChildRows("apmodelapmodelg")
                        For Each dr In drChild
                            dr("pid") = pid.iValue
                            dr("codeap") = codeap.iValue
                        Next
                        ' Field and query rows under each child get the new pid only when pid
                        ' changed since load. For example, if a record is loaded with "A" and
                        ' saved with "B", those rows move to "B".
                        If oPid.Value <> pid.iValue Then
                            '連動 UPDATE 子檔
                            Dim drChildm() As DataRow = drm.GetChildRows("apmodelapmodelg")
                            For Each dr In drChildm
                                dr("pid") = pid.iValue
                                Dim drChildgf As DataRow
                                Dim drChildgfB() As DataRow = dr.GetChildRows("apmodelgapfield")
                                For Each drChildgf In drChildgfB
                                    drChildgf("pid") = pid.iValue
                                Next
                                Dim drChildgfs As DataRow
                                Dim drChildgfsB() As DataRow = dr.GetChildRows("apmodelgapfieldquery")
                                For Each drChildgfs In drChildgfsB
                                    drChildgfs("pid") = pid.iValue
                                Next
                            Next
                        End If
                    End If
                End If
                str = "<script language='javascript'>" & vbCrLf
                ' After a save, with or without errors, the left frame shows the apmodelg list.
                str = str & "parent.frames.left.document.location.href='gen01g.aspx?npg=" & Url & "';" & vbCrLf
                str = str & "</script>" & vbCrLf
                Page.ClientScript.RegisterStartupScript(GetType(String), "closed", str)
            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(panel1, btn.DataSchema)
                    ' Url becomes "apmodel" only when the delete succeeds; otherwise the left
                    ' frame still goes to apmodelg.
                    Url = "apmodel"
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
                str = "<script language='javascript'>" & vbCrLf
                str = str & "parent.frames.left.document.location.href='gen01g.aspx?npg=" & Url & "';" & vbCrLf
                ' Reloading with npg=newload sends the right frame into the new-record branch of
                ' page_Load.
                str = str & "parent.frames.right.document.location.href='gen01model.aspx?npg=newload';" & vbCrLf
                str = str & "</script>" & vbCrLf
                Page.ClientScript.RegisterStartupScript(GetType(String), "closed", str)
        End Select
    End Sub

End Class
