' Edits the translations of one language key for a program element and saves them. On first load
' the page copies the element's identifiers from the request into its controls and derives pgid
' and pid where it can. It takes the key from the apmodelg record, from the request, or from
' setKey's pattern, and then bindData lists every language with its current text. Saving writes
' the key into the element's own record and adds or updates one aplanguageb row per language, then
' returns the key to the dialog. Rows go to the store when pagetype is "custom" and to the
' standard records otherwise; the ViewState pagetype and the controls filled on first load drive
' every later step.
Imports Belneren.Web.BusinessFacade
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Partial Public Class setLanguage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rows for the language grid: one per language with its lgtype and lgname, plus the
    ''' lgkey/lgvalue translation when one exists. The constructor rebuilds it empty on every
    ''' request and only bindData fills it.
    ''' </summary>
    Private dt As DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup runs only on the first request; the save postback relies on the values placed in
        ' the controls here.
        If Not IsPostBack Then
            ' A missing pagetype becomes an empty string, which every later test treats as
            ' standard because only "custom" selects the store methods.
            ViewState("pagetype") = IIf(String.IsNullOrEmpty(Request("pagetype")), "", Request("pagetype"))         '設定該畫面是標準(standard)或特定(custom)
            lgkey.Text = Request("titlekey")
            gid.Text = Request("gid")
            tbname.Text = Request("tbname")
            ' pgid comes straight from the request for help entries or when there is no gid;
            ' otherwise it is looked up from gid, so a gid in the request takes precedence over
            ' any pgid passed with it.
            If tbname.Text = "aphelp" Then
                pgid.Text = Request("pgid")
            ElseIf String.IsNullOrEmpty(gid.Text) Then
                pgid.Text = Request("pgid")
            Else
                pgid.Text = Belneren.Web.DataAccess.ModularService.GetPgid(gid.Text)
            End If
            fid.Text = Request("fid")
            ' pid is derived from pgid when one is known and taken from the request only when pgid
            ' is empty.
            If String.IsNullOrEmpty(pgid.Text) Then
                pid.Text = Request("pid")
            Else
                pid.Text = Belneren.Web.DataAccess.ModularService.GetPid(pgid.Text)
            End If
            code.Text = Request("code")
            pt.Text = Request("pt")

            '依該畫面為standard或custom來設定lgkey值
            If ViewState("pagetype") = "custom" Then
                If tbname.Text = "apmodelg" Then                                            ' 群組title
                    If pt.Text = "lan1" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecordRunTime(tbname.Text, pgid.Text, gid.Text)("mstring1").ToString
                    ElseIf pt.Text = "lan2" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecordRunTime(tbname.Text, pgid.Text, gid.Text)("mstring2").ToString
                    ElseIf pt.Text = "lan3" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecordRunTime(tbname.Text, pgid.Text, gid.Text)("mstring3").ToString
                    ElseIf pt.Text = "lan4" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecordRunTime(tbname.Text, pgid.Text, gid.Text)("mstring4").ToString
                    ElseIf pt.Text = "lan5" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecordRunTime(tbname.Text, pgid.Text, gid.Text)("mtstyles").ToString
                    End If
                End If
            Else
                ' Standard counterpart with the same pt-to-column mapping, looked up by gid alone.
                If tbname.Text = "apmodelg" Then                                            ' 群組title
                    If pt.Text = "lan1" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecord(tbname.Text, gid.Text)("mstring1").ToString
                    ElseIf pt.Text = "lan2" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecord(tbname.Text, gid.Text)("mstring2").ToString
                    ElseIf pt.Text = "lan3" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecord(tbname.Text, gid.Text)("mstring3").ToString
                    ElseIf pt.Text = "lan4" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecord(tbname.Text, gid.Text)("mstring4").ToString
                    ElseIf pt.Text = "lan5" Then
                        lgkey.Text = iXmlProvider.SelectSingleRecord(tbname.Text, gid.Text)("mtstyles").ToString
                    End If
                End If
            End If
            ' setKey must run after the apmodelg lookup and before bindData, because bindData
            ' filters translations by whatever lgkey holds at this point; a key still blank here
            ' yields a grid with no translation values.
            setKey()
            ' Button and header texts come from iMessage; column 2 is the one holding the lgvalue
            ' textbox that saveData reads.
            btnSave.Text = iMessage.GetString("btn_Save")
            DataGrid1.Columns(1).HeaderText = iMessage.GetString("gen01fieldf_language")
            DataGrid1.Columns(2).HeaderText = iMessage.GetString("GEN0201bg_MEMO")
            bindData()

        End If

    End Sub

    ''' <summary>
    ''' Runs on every request, so dt always starts empty with the four string columns bindData
    ''' fills.
    ''' </summary>
    Public Sub New()
        dt = New DataTable("language")
        Dim lgtype As DataColumn = New DataColumn("lgtype", Type.GetType("System.String"))
        Dim lgname As DataColumn = New DataColumn("lgname", Type.GetType("System.String"))
        ' The local lgkey is a DataColumn and hides the page's lgkey control only inside this
        ' constructor.
        Dim lgkey As DataColumn = New DataColumn("lgkey", Type.GetType("System.String"))
        dt.Columns.Add(lgtype)
        dt.Columns.Add(lgname)
        dt.Columns.Add(lgkey)
        dt.Columns.Add(New DataColumn("lgvalue", Type.GetType("System.String")))
    End Sub

    ''' <summary>
    ''' Builds one grid row per language listed in aplanguageh, pairs each row with that language's
    ''' translation of the current lgkey, and binds the rows sorted by lgtype.
    ''' </summary>
    Private Sub bindData()
        Dim dr As DataRow
        Dim dv As DataView
        Dim filter As String
        Dim dr2() As DataRow
        Dim d As DataRow
        Dim lgt As String
        Dim drb As DataRow
        Dim drb1() As DataRow
        Dim i As Integer
        dr2 = iXmlProvider.SelectRecords("aplanguageh", "")             '讀取language清單
        For Each d In dr2
            lgt = d("lgtype")
            dr = dt.NewRow
            dr("lgtype") = lgt
            dr("lgname") = d("lgname")
            ' Single quotes are doubled so they survive inside the filter literal: a key PG_A'B
            ' becomes lgkey='PG_A''B'.
            filter = "lgtype='" + lgt.Replace("'", "''") + "' and lgkey='" & lgkey.Text.Replace("'", "''") & "'"
            ' Custom pages read translations through SelectDataRowsLanguage; standard pages read
            ' them from aplanguageb.
            If ViewState("pagetype") = "custom" Then
                drb1 = iXmlProvider.SelectDataRowsLanguage(filter)
            Else
                drb1 = iXmlProvider.SelectRecords("aplanguageb", filter)
            End If

            ' With several matches the last one wins. With none, lgkey and lgvalue stay null, but
            ' the row is still added so a value can be entered for that language.
            For Each drb In drb1
                dr("lgkey") = drb("lgkey")
                dr("lgvalue") = drb("lgvalue")
            Next
            drb1 = Nothing
            dt.Rows.Add(dr)
        Next
        dr2 = Nothing
        dv = dt.DefaultView
        ' Sorting the view by lgtype fixes the grid order whatever order aplanguageh returned.
        dv.Sort = "lgtype"
        DataGrid1.DataSource = dv
        DataGrid1.DataBind()

    End Sub

    ''' <summary>
    ''' Writes lgkey into the owning record chosen by tbname and pt, then stores each grid row's
    ''' text as the translation of lgkey for that row's language. The two top-level blocks are
    ''' exclusive: "custom" uses the store methods with the application id, and any other pagetype
    ''' uses the standard methods.
    ''' </summary>
    Private Sub saveData()
        ' Field order of an aplanguageb row, used for both add and update: lgtype, lgkey, lgvalue,
        ' pid, pgid, gid, fid, tbname.
        Dim tvalue(7) As Object
        ' Two-part keys: (pid, code) for apmenu, (pgid, bodyno) for aphelp, and (fid, gid) for
        ' apfield and apfieldquery.
        Dim keyValue(1) As Object
        Dim dr As DataRow
        Dim datagrid1Item As DataGridItem
        Dim keyValue2() As Object
        Dim lanfd, lanfnm As String
        Dim keyvalue0, keyvalue1, aphelpstring As String
        Dim strSql As String
        Dim drb1() As DataRow

        If ViewState("pagetype") = "custom" Then
            ' The program must exist in the store before any store record is edited, so a missing
            ' apmodel copy for pgid is first created for the current application.
            If iXmlProvider.SelectSingleRecordStore("apmodel", pgid.Text, "") Is Nothing Then           '未存在custom table
                iXmlProvider.CopyProgramToStore(pgid.Text, iUserInfo.ApplicationId)
            End If

            ' The record and field that receive lgkey depend on tbname and pt, matching the keys
            ' setKey generates; for apmodel, pt help targets abortname and any other pt targets
            ' titlekey.
            If tbname.Text = "apmodel" Then
                keyvalue0 = pgid.Text
                If pt.Text = "help" Then
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("abortname") = lgkey.Text
                Else
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("titlekey") = lgkey.Text
                End If

            ElseIf tbname.Text = "approcess" Then                                               ' 案件代號
                keyvalue0 = pid.Text
                iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("titlekey") = lgkey.Text
            ElseIf tbname.Text = "apmodelg" Then                                                ' 群組title
                keyvalue0 = gid.Text
                If pt.Text = "lan1" Then
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("mstring1") = lgkey.Text
                ElseIf pt.Text = "lan2" Then
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("mstring2") = lgkey.Text
                ElseIf pt.Text = "lan3" Then
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("mstring3") = lgkey.Text
                ElseIf pt.Text = "lan4" Then
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("mstring4") = lgkey.Text
                ElseIf pt.Text = "lan5" Then                                    'grid title
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("mtStyles") = lgkey.Text
                ElseIf pt.Text = "st" Then                                      'stype title
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("maintitle") = lgkey.Text
                End If

            ElseIf tbname.Text = "apmenu" Then                                                  ' menu title
                keyValue(0) = pid.Text
                keyValue(1) = code.Text
                iXmlProvider.SelectSingleRecordStore(tbname.Text, keyValue, "").Item("titlekey") = lgkey.Text

            ElseIf tbname.Text = "aphelp" Then                                                  'help
                keyValue(0) = pgid.Text

                ' The help record's second key is the bodyno of the first aphelp store row,
                ' ordered by porder, whose pgid2 is pgid and whose pgidbefore is gid; at least one
                ' such row must exist for the (0) index to succeed.
                keyValue(1) = iXmlProvider.SelectRecordsStore("aphelp", "pgid2='" & pgid.Text.Replace("'", "''") & "' and pgidbefore='" & gid.Text.Replace("'", "''") & "'", "porder", "")(0)("bodyno")
                iXmlProvider.SelectSingleRecordStore(tbname.Text, keyValue, "").Item("imagepath") = lgkey.Text
            ElseIf tbname.Text = "apfield" Then                                                     'apfiled 的labelkey1
                ' pt lan1 to lan3 select titlekey1 to titlekey3; only these three values set the
                ' field name.
                If pt.Text = "lan1" Then
                    lanfd = "titlekey1"
                ElseIf pt.Text = "lan2" Then
                    lanfd = "titlekey2"
                ElseIf pt.Text = "lan3" Then
                    lanfd = "titlekey3"
                End If
                keyValue(0) = fid.Text
                keyValue(1) = gid.Text
                iXmlProvider.SelectSingleRecordStore(tbname.Text, keyValue, "").Item(lanfd) = lgkey.Text

            ElseIf tbname.Text = "apfieldquery" Then                                                     'apfiled 的labelkey1
                If pt.Text = "lan1" Then
                    lanfnm = "titlekey1"
                ElseIf pt.Text = "lan2" Then
                    lanfnm = "titlekey2"
                ElseIf pt.Text = "lan3" Then
                    lanfnm = "titlekey3"
                End If
                keyValue(0) = fid.Text
                keyValue(1) = gid.Text
                iXmlProvider.SelectSingleRecordStore(tbname.Text, keyValue, "").Item(lanfnm) = lgkey.Text
            Else
                ' For an unrecognised tbname no owning record is touched, but the translations
                ' below are still saved.
                keyvalue0 = ""
            End If

            ' Values are read back from the posted grid, not from dt, which is empty on a
            ' postback; cell 0 carries the language type and cell 2 the lgvalue textbox.
            For Each datagrid1Item In DataGrid1.Items
                tvalue(0) = datagrid1Item.Cells(0).Text
                tvalue(1) = lgkey.Text
                tvalue(2) = CType(datagrid1Item.Cells(2).FindControl("lgvalue"), TextBox).Text

                tvalue(3) = pid.Text
                tvalue(4) = pgid.Text
                tvalue(5) = gid.Text
                tvalue(6) = fid.Text
                tvalue(7) = tbname.Text

                ' A translation is keyed by (language type, lgkey) within the application: an
                ' existing one is updated and a missing one is added.
                keyValue2 = New Object() {datagrid1Item.Cells(0).Text, lgkey.Text}
                dr = iXmlProvider.SelectSingleRecordStore("aplanguageb", keyValue2, iUserInfo.ApplicationId)
                If dr Is Nothing Then
                    iXmlProvider.AddRecordStore("aplanguageb", tvalue, iUserInfo.ApplicationId)
                Else
                    iXmlProvider.UpdateRecordStore("aplanguageb", tvalue, iUserInfo.ApplicationId)
                End If
                dr = Nothing
            Next
        End If

        ' Same tbname and pt routing as the custom block but against standard records, except that
        ' apmodel and aphelp still go through the store methods.
        If ViewState("pagetype") <> "custom" Then                   'standard
            If tbname.Text = "apmodel" Then
                keyvalue0 = pgid.Text
                If pt.Text = "help" Then
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("abortname") = lgkey.Text
                Else
                    iXmlProvider.SelectSingleRecordStore(tbname.Text, keyvalue0, "").Item("titlekey") = lgkey.Text
                End If

            ElseIf tbname.Text = "approcess" Then                                               ' 案件代號
                keyvalue0 = pid.Text
                iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("titlekey") = lgkey.Text
            ElseIf tbname.Text = "apmodelg" Then                                                ' 群組title
                keyvalue0 = gid.Text
                If pt.Text = "lan1" Then
                    iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("mstring1") = lgkey.Text
                ElseIf pt.Text = "lan2" Then
                    iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("mstring2") = lgkey.Text
                ElseIf pt.Text = "lan3" Then
                    iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("mstring3") = lgkey.Text
                ElseIf pt.Text = "lan4" Then
                    iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("mstring4") = lgkey.Text
                ElseIf pt.Text = "lan5" Then                                                'grid title
                    iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("mtStyles") = lgkey.Text
                ElseIf pt.Text = "st" Then                                      'stype title
                    iXmlProvider.SelectSingleRecord(tbname.Text, keyvalue0).Item("maintitle") = lgkey.Text
                End If

            ElseIf tbname.Text = "apmenu" Then                                                  ' menu title
                keyValue(0) = pid.Text
                keyValue(1) = code.Text
                iXmlProvider.SelectSingleRecord(tbname.Text, keyValue).Item("titlekey") = lgkey.Text

            ElseIf tbname.Text = "aphelp" Then                                                  'help
                keyValue(0) = pgid.Text

                ' Same first-by-porder bodyno lookup as in the custom block.
                keyValue(1) = iXmlProvider.SelectRecordsStore("aphelp", "pgid2='" & pgid.Text.Replace("'", "''") & "' and pgidbefore='" & gid.Text.Replace("'", "''") & "'", "porder", "")(0)("bodyno")
                iXmlProvider.SelectSingleRecordStore(tbname.Text, keyValue, "").Item("imagepath") = lgkey.Text
            ElseIf tbname.Text = "apfield" Then                                                 'apfiled 的labelkey1
                If pt.Text = "lan1" Then
                    lanfd = "titlekey1"
                ElseIf pt.Text = "lan2" Then
                    lanfd = "titlekey2"
                ElseIf pt.Text = "lan3" Then
                    lanfd = "titlekey3"
                End If
                keyValue(0) = fid.Text
                keyValue(1) = gid.Text
                iXmlProvider.SelectSingleRecord(tbname.Text, keyValue).Item(lanfd) = lgkey.Text

            ElseIf tbname.Text = "apfieldquery" Then                                                     'apfiled 的labelkey1
                If pt.Text = "lan1" Then
                    lanfnm = "titlekey1"
                ElseIf pt.Text = "lan2" Then
                    lanfnm = "titlekey2"
                ElseIf pt.Text = "lan3" Then
                    lanfnm = "titlekey3"
                End If
                keyValue(0) = fid.Text
                keyValue(1) = gid.Text
                iXmlProvider.SelectSingleRecord(tbname.Text, keyValue).Item(lanfnm) = lgkey.Text
            Else
                keyvalue0 = ""
            End If
            For Each datagrid1Item In DataGrid1.Items
                tvalue(0) = datagrid1Item.Cells(0).Text
                tvalue(1) = lgkey.Text
                tvalue(2) = CType(datagrid1Item.Cells(2).FindControl("lgvalue"), TextBox).Text
                tvalue(3) = pid.Text
                tvalue(4) = pgid.Text
                tvalue(5) = gid.Text
                tvalue(6) = fid.Text
                tvalue(7) = tbname.Text
                ' Existence is checked with the same quote-doubled filter that bindData uses, so
                ' languages that bindData found a translation for are updated and the rest are
                ' added.
                strSql = "lgtype='" + datagrid1Item.Cells(0).Text.Replace("'", "''") + "' and lgkey='" & lgkey.Text.Replace("'", "''") & "'"
                drb1 = iXmlProvider.SelectRecords("aplanguageb", strSql)
                If drb1.Length = 0 Or drb1 Is Nothing Then
                    iXmlProvider.AddRecord("aplanguageb", tvalue)
                Else
                    iXmlProvider.UpdateRecord("aplanguageb", tvalue)
                End If
                drb1 = Nothing
            Next
        End If

    End Sub

    ''' <summary>
    ''' An empty lgkey, which remains when setKey has no pattern for the tbname and pt, skips saving
    ''' and leaves the dialog open.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If lgkey.Text <> "" Then
            saveData()
            Dim strJavaScript As String = ""
            strJavaScript &= " var imd = new iModalDialog();" & vbCrLf
            ' JavaScriptStringEncode escapes quotes and backslashes so the key stays inside the
            ' single-quoted literal; the script returns the key through iModalDialog and then
            ' closes it.
            strJavaScript &= " imd.returnValue('" & System.Web.HttpUtility.JavaScriptStringEncode(lgkey.Text) & "');" & vbCrLf
            strJavaScript &= " imd.close();"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "errscript", strJavaScript, True)
        End If
    End Sub
    ''' <summary>
    ''' Fills a blank lgkey with a prefix chosen by tbname and pt plus the element's ids, and keeps
    ''' any key already present. For example, tbname apfield with pt lan2, gid G1 and fid F3 gives
    ''' FD2_G1_F3, and apmodel with pt help and pgid P01 gives PG_Help_P01.
    ''' </summary>
    Private Sub setKey()
        ' Trim means a whitespace-only key is also replaced; an unmatched tbname or pt leaves it
        ' blank.
        If Trim(lgkey.Text) = "" Then
            If tbname.Text = "approcess" Then                                                   ' 案件代號
                lgkey.Text = "AP_" & pid.Text
            ElseIf tbname.Text = "apmodel" Then                                                 '程式記錄
                If pt.Text = "help" Then
                    lgkey.Text = "PG_Help_" & pgid.Text
                Else
                    lgkey.Text = "PG_" & pgid.Text
                End If
            ElseIf tbname.Text = "apmodelg" Then                                                 'ModelG記錄
                ' Group keys share the MG_ prefix and differ by suffix: none for lan1, then
                ' _groupfooter, _total, _reportfooter and _maintitle; pt st switches to ST_ with
                ' _dbname.
                If pt.Text = "lan1" Then                                                        'title
                    lgkey.Text = "MG_" & gid.Text
                ElseIf pt.Text = "lan2" Then
                    lgkey.Text = "MG_" & gid.Text & "_groupfooter"                                  'Groupfooter
                ElseIf pt.Text = "lan3" Then
                    lgkey.Text = "MG_" & gid.Text & "_total"                                        'Total
                ElseIf pt.Text = "lan4" Then
                    lgkey.Text = "MG_" & gid.Text & "_reportfooter"                                  'Reportfooter
                ElseIf pt.Text = "lan5" Then
                    lgkey.Text = "MG_" & gid.Text & "_maintitle"                                  'grid title
                ElseIf pt.Text = "st" Then
                    lgkey.Text = "ST_" & gid.Text & "_dbname"                                  'dbname
                End If

            ElseIf tbname.Text = "apfield" Then                                                 '欄位
                If pt.Text = "lan1" Then                                                        'title
                    lgkey.Text = "FD1_" & gid.Text & "_" & fid.Text
                ElseIf pt.Text = "lan2" Then
                    lgkey.Text = "FD2_" & gid.Text & "_" & fid.Text
                ElseIf pt.Text = "lan3" Then                                                        'title
                    lgkey.Text = "FDT_" & gid.Text & "_" & fid.Text
                End If
            ElseIf tbname.Text = "apfieldquery" Then                                                 '欄位
                If pt.Text = "lan1" Then                                                        'title
                    lgkey.Text = "FQ_" & gid.Text & "_" & fid.Text
                ElseIf pt.Text = "lan2" Then
                    lgkey.Text = "FQ2_" & gid.Text & "_" & fid.Text
                ElseIf pt.Text = "lan3" Then                                                        'title
                    lgkey.Text = "FQT_" & gid.Text & "_" & fid.Text
                End If

            ElseIf tbname.Text = "apmenu" Then                                                  'Menu
                ' Menu keys join pid and code, so pid P1 and code 02 give APM_P1_02.
                lgkey.Text = "APM_" & pid.Text & "_" & code.Text
            ElseIf tbname.Text = "aphelp" Then                                                      'help
                lgkey.Text = "APHELP_" & pgid.Text & "_" & gid.Text
            End If

        End If
    End Sub

End Class
