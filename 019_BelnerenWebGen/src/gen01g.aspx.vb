' Builds a collapsible HTML tree of the stored definitions and hands it to the browser as the
' JavaScript string variable str1. Page_Load walks the approcess records, and each method below
' appends one deeper level as a nested table: apmenu groups, apmodel rows, apmodelg groups, and
' then apfield or apfieldquery rows. A level is expanded only on the branch whose key matches the
' session values gen01_pid, gen01_pgid and gen01_gid, and only when the npg query value names that
' level or a deeper one. Every method writes into the shared field str1 in call order, so each
' child table lands directly after its parent row.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class gen01g
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Accumulates the whole tree markup during one request and is read back in Page_Load when the
    ''' startup script is registered.
    ''' </summary>
    Public str1 As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Lists every process except the one whose pid is 'GEN', sorted by porder.
        Dim datarows() As DataRow = iXmlProvider.SelectRecords("approcess", "pid<>'GEN'", "porder asc")
        Dim datarow As DataRow

        Dim headmenustr As String
        str1 &= "<table id='MenuTable' border='0'>"
        For Each datarow In datarows
            str1 += "<tr><td style='width:0px;'></td><td id='approcess_" + datarow("pid") + "'>"
            ' The process row is drawn open and its menus are inserted only when npg is one of the
            ' three deeper levels and this pid is the one stored in session; every other process
            ' is left collapsed.
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And Session("gen01_pid") = datarow("pid") Then
                headmenustr = "one_open"
            Else
                headmenustr = "one_close"
            End If
            ' The image id repeats the pid in the td id, and the showhide arguments name the level
            ' below this node ('apmenu') and its key.
            str1 += "<img src='images/" + headmenustr + ".gif' id=img_approcess_" + datarow("pid") + " style='cursor:pointer' onclick=showhide(" + "'"c + "apmenu" + "'"c + "," + "'"c + datarow("pid") + "'"c + ")>"
            str1 += "<img src='images/s_menu.gif' style='cursor:pointer' alt='" + iMessage.GetString("gen01g_doubleclick") + "' ondblclick=UpdateNodes('apmenu','" + datarow("pid") + "'"c + ")> "
            str1 += datarow("porder")
            ' Only the name is HTML-encoded. The link opens the process editor in the frame named
            ' right, and its text looks like "Name(P1)".
            str1 += "<a href='gen01process.aspx?pid=" + datarow("pid") + "' target=right title=" + "'"c + datarow("pid") + "'"c + ">" + Server.HtmlEncode(datarow("name").ToString()) + "(" + datarow("pid") + ")" + "</a>"
            str1 = str1 & "</td></tr>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And Session("gen01_pid") = datarow("pid") Then
                insert_apmenu(datarow("pid"))
            End If
        Next
        str1 &= "</table>"

        ' Line breaks are removed so the markup fits in one JavaScript string literal. Backslashes
        ' are doubled before quotes are escaped; if the order were reversed, the backslash added
        ' before each quote would be doubled again. For example, a"b\c becomes a\"b\\c.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "treetable", "<script language='javascript'>" & vbCrLf & "var str1=""" & Replace(Replace(Replace(Replace(Replace(str1, vbCrLf, ""), vbLf, ""), vbCr, ""), "\", "\\"), """", "\""") & """;" & vbCrLf & "</script>" & vbCrLf)
    End Sub
    ''' <summary>
    ''' Appends the menu groups of one process: an optional group for models that have no listed
    ''' menu, then one row per apmenu record. It recurses into insert_apmodel for the group holding
    ''' the session's current model.
    ''' </summary>
    Private Sub insert_apmenu(ByVal inpid As String)
        Dim strwhere As String
        strwhere = "pid='" & inpid & "'"
        Dim headmenustr As String
        Dim datarows1() As DataRow = iXmlProvider.SelectRecords("apmenu", strwhere, "porder asc")
        Dim datarow1 As DataRow
        str1 &= "<tr><td style='width:0px;'></td>"
        str1 = str1 & "<td><table id='tb_approcess_" & inpid & "' border='0'>"

        Dim MenuCode As String = ""
        ' Any exception during the lookup leaves MenuCode empty, and an empty MenuCode selects the
        ' no-menu group at the expansion checks below.
        Try
            MenuCode = iXmlProvider.SelectSingleRecord("apmodel", Session("gen01_pgid"))("apmenucode")
        Catch ex As Exception

        End Try

        strwhere = "pid='" & inpid & "'"

        ' Queries apmenu a second time with the same filter as datarows1. Here the codes are used
        ' only to build an exclusion filter.
        Dim datarows As DataRow() = iXmlProvider.SelectRecords("apmenu", "pid='" & inpid & "'", "porder asc")

        ' Appends one exclusion per menu code. For pid P1 with codes A and B, the filter becomes
        ' "pid='P1' and apmenucode<>'A' and apmenucode<>'B'", which matches only models outside
        ' every listed menu.
        For Each dataro As DataRow In datarows
            strwhere += " and apmenucode<>'" + dataro("code") + "'"

        Next
        datarows = Nothing

        Dim datsa() As DataRow = iXmlProvider.SelectRecords("apmodel", strwhere, "porder asc")


        ' The no-menu group row is written only when at least one such model exists. Its id ends
        ' in "_" because the menu code is empty, which matches the tb_apmenu_P1_ table id written
        ' by insert_apmodel.
        If datsa.Length > 0 Then
            str1 = str1 & "<tr><td style='width:8px;'></td><td id='apmenu_" & inpid & "_'>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And MenuCode = "" Then
                headmenustr = "one_open"
            Else
                headmenustr = "one_close"
            End If
            str1 = str1 & "<img src='images/" & headmenustr & ".gif' id='img_apmenu_" & (inpid & "_") & "' style='cursor:pointer' onclick=showhide('apmodel','" & inpid & "','')>"
            str1 &= "<font color='#372aa3'><b>" & iMessage.GetString("none_code") & "</b></font>"
            str1 = str1 & "</td></tr>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And MenuCode = "" Then
                insert_apmodel(inpid, "")
            End If
        End If
        datsa = Nothing

        For Each datarow1 In datarows1
            str1 += "<tr><td style='width:8px;'></td><td id='apmenu_" + datarow1("pid") + "_" + datarow1("code") + "'>"
            ' The group is opened only when its code equals the apmenucode of the session's
            ' current model.
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And MenuCode = datarow1("code") Then
                headmenustr = "one_open"
            Else
                headmenustr = "one_close"
            End If
            str1 += "<img src='images/" + headmenustr + ".gif' id=img_apmenu_" + inpid + "_" + datarow1("code") + " style='cursor:pointer' onclick=showhide(" + "'"c + "apmodel" + "'"c + "," + "'"c + inpid + "'"c + ",'" & datarow1("code") & "')>"
            str1 += "<font color='#372aa3'><b>" + Server.HtmlEncode(datarow1("name").ToString()) + "</b></font>"
            str1 = str1 & "</td></tr>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And MenuCode = datarow1("code") Then
                insert_apmodel(inpid, datarow1("code"))
            End If
        Next
        str1 &= "</table></td></tr>"
    End Sub
    ''' <summary>
    ''' Appends the models under one menu code of a process. An empty MenuCode means the no-menu
    ''' group, so the filter is rebuilt as the same exclusion list that insert_apmenu uses.
    ''' </summary>
    Private Sub insert_apmodel(ByVal inpid As String, ByVal MenuCode As String)
        Dim strwhere As String
        strwhere = "pid='" & inpid & "' and apmenucode='" & MenuCode & "'"
        Dim datarows2() As DataRow
        Dim datarow1 As DataRow
        Dim headmenustr As String
        If MenuCode = "" Then
            strwhere = "pid='" & inpid & "'"
            Dim datarows As DataRow() = iXmlProvider.SelectRecords("apmenu", "pid='" & inpid & "'", "porder asc")
            For Each dataro As DataRow In datarows
                strwhere += " and apmenucode<>'" + dataro("code") + "'"

            Next
            datarows = Nothing
        End If

        datarows2 = iXmlProvider.SelectRecords("apmodel", strwhere, "porder asc")
        str1 = str1 & "<tr><td style='width:0px;'></td>"
        str1 = str1 & "<td><table id='tb_apmenu_" & inpid & "_" & MenuCode & "' border='0'>"

        For Each datarow1 In datarows2

            str1 += "<tr><td style='width:8px;'></td><td id='apmodel_" + datarow1("pgid") + "'>"
            ' npg equal to apmodel is not enough here; a model opens only for apmodelg or apfield,
            ' and only when its pgid equals the session's gen01_pgid.
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And Session("gen01_pgid") = datarow1("pgid") Then
                headmenustr = "one_open"
            Else
                headmenustr = "one_close"
            End If
            str1 += "<img src='images/" + headmenustr + ".gif' id=img_apmodel_" + datarow1("pgid") + " style='cursor:pointer' onclick=showhide(" + "'"c + "apmodelg" + "'"c + "," + "'"c + datarow1("pgid") + "'"c + ")>"
            str1 += "<img src='images/s_submenu.gif' style='cursor:pointer' alt='" + iMessage.GetString("gen01g_doubleclick") + "' ondblclick=UpdateNodes(" + "'" + "apmodelg" + "'" + "," + "'" + datarow1("pgid") + "'"c + ")>&nbsp;<u>" + datarow1("porder") + "</u>&nbsp"
            ' The link passes the model's pgid and its pid (under the parameter name pig) to the
            ' model editor.
            str1 += "<a href='gen01model.aspx?pgid=" + datarow1("pgid") + "&pig=" + datarow1("pid") + "' target=right title=" + datarow1("pgid") + ">" + Server.HtmlEncode(datarow1("name").ToString()) + "(" + datarow1("pgid") + ")" + "</a>"
            str1 = str1 & "</td></tr>"
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And Session("gen01_pgid") = datarow1("pgid") Then
                insert_apmodelg(datarow1("pgid"))
            End If
        Next
        str1 &= "</table></td></tr>"
    End Sub
    ''' <summary>
    ''' Appends the groups of one model, newest gid first, and recurses into insert_apfield for the
    ''' session's current gid.
    ''' </summary>
    Private Sub insert_apmodelg(ByVal inpgid As String)
        Dim SQLstr As String = "pgid='" & inpgid & "'"
        Dim heditmenustr, gformtype As String
        Dim datarows() As DataRow = iXmlProvider.SelectRecords("apmodelg", SQLstr, "gid desc")
        Dim datarow As DataRow
        Dim CodePT As String
        ' The page type is read once for the model, then copied into a codept attribute on every
        ' group cell next to that group's formtype.
        CodePT = ModularService.GetPageType(inpgid)

        str1 = str1 & "<tr><td style='width:0px;'></td>"
        str1 = str1 & "<td><table id='tb_apmodel_" & inpgid & "' border='0'>"
        For Each datarow In datarows
            str1 += "<tr><td style='width:8px;'></td><td id='apmodelg_" + datarow("gid") + "' codept='" & CodePT & "'  formtype='" & datarow("formtype") & "'>"
            If (Request.QueryString("npg") = "apfield") And Session("gen01_gid") = datarow("gid") Then
                heditmenustr = "one_open"
            Else
                heditmenustr = "one_close"
            End If
            str1 += "<img src='images/" + heditmenustr + ".gif' id=img_apmodelg_" + datarow("gid") + " style='cursor:pointer' onclick=showhide(" + "'"c + "apfield" + "'"c + "," + "'"c + datarow("gid") + "'"c + ")>"
            str1 += "<img src='images/s_submenu2.gif' style='cursor:pointer' alt='" + iMessage.GetString("gen01g_doubleclick") + "'  ondblclick=UpdateNodes(" + "'" + "apfield" + "'" + "," + "'" + datarow("gid") + "'"c + ")> "
            ' Chooses the editing page from the group's formtype. Both "QU" and "qu" are
            ' matched.
            gformtype = ""
            Select Case datarow("formtype").ToString
                Case "g", "bg", "f", "bf", "QU", "qu"
                    gformtype = "gen01modelg"
                Case "tj"
                    gformtype = "gen02modelg"
                Case "b"
                    gformtype = "gen08modelg"
                Case "r"
                    gformtype = "ReportHead"
                Case "rs", "cr"
                    gformtype = "gen08modelg"
            End Select
            ' Any formtype not listed above leaves gformtype empty, so the link begins with
            ' ".aspx".
            str1 += "<a href='" + gformtype + ".aspx?pgid=" + datarow("pgid") + "&pig=" + datarow("pid") + "&gid=" + datarow("gid") + "' target=right title=" + datarow("gid") + ">" + datarow("gid") + "</a>"
            If (Request.QueryString("npg") = "apfield") And Session("gen01_gid") = datarow("gid") Then
                insert_apfield(datarow("gid"), datarow("formtype"))
            End If

        Next
        str1 &= "</table></td></tr>"
    End Sub
    ''' <summary>
    ''' Chooses which field sections to show from the model's page type, then delegates each section
    ''' to insert_apfieldsub.
    ''' </summary>
    Private Sub insert_apfield(ByVal ingid As String, ByVal informtype As String)

        Dim SQLstr As String = ""

        Dim CodePT As Object
        SQLstr = "gid='" & ingid & "'"

        ' The model key is derived from the group id before the page type is looked up, because
        ' only the gid is passed in.
        CodePT = ModularService.GetPageType(ModularService.GetPgid(ingid))
        str1 = str1 & "<tr><td style='width:0px;'></td>"
        str1 = str1 & "<td><table id='tb_apmodelg_" & ingid & "' border='0'>"

        ' A null or DBNull page type becomes an empty string so that the comparisons below run
        ' against plain text and fall to the final branch.
        CodePT = IIf(IsDBNull(CodePT) Or CodePT Is Nothing, "", CodePT)
        ' Types "05" and "03" get two always-open sections, query fields (Q) and content fields
        ' (C). Types "15" and "08" get only the query section, and any other type lists plain
        ' fields with no section header.
        If CodePT = "05" Or CodePT = "03" Then
            SQLstr = "gid='" & ingid & "' "
            str1 = str1 & "<tr><td style='width:8px;'></td><td >"
            str1 = str1 & "<img src='images/one_open.gif'><font color='#372aa3'><b>" & iMessage.GetString("SpecForm_reportquery") & "(QueryInput)</b></font>"
            str1 = str1 & "</td></tr>"

            insert_apfieldsub(ingid, informtype, SQLstr, CodePT, "Q")

            SQLstr = "gid='" & ingid & "' "
            str1 = str1 & "<tr><td style='width:8px;'></td><td >"
            str1 = str1 & "<img src='images/one_open.gif'><font color='#372aa3'><b>" & iMessage.GetString("GEN0201bg_MEMO") & "(Content)</b></font>"
            str1 = str1 & "</td></tr>"
            insert_apfieldsub(ingid, informtype, SQLstr, CodePT, "C")

        ElseIf CodePT = "15" Or CodePT = "08" Then
            SQLstr = "gid='" & ingid & "' "
            str1 = str1 & "<tr><td style='width:8px;'></td><td >"
            str1 = str1 & "<img src='images/one_open.gif'><font color='#372aa3'><b>" & iMessage.GetString("SpecForm_reportquery") & "(QueryInput)</b></font>"
            str1 = str1 & "</td></tr>"
            insert_apfieldsub(ingid, informtype, SQLstr, CodePT, "Q")
        Else


            insert_apfieldsub(ingid, informtype, SQLstr, CodePT, "")
        End If

        str1 &= "</table></td></tr>"
    End Sub
    ''' <summary>
    ''' FieldCode "Q" reads apfieldquery in porderg order. Any other code, including "C" and the
    ''' empty string, reads apfield in porder order, using the filter passed in.
    ''' </summary>
    Private Sub insert_apfieldsub(ByVal ingid As String, ByVal informtype As String, ByVal SQLstr As String, ByVal CodePT As String, ByVal FieldCode As String)
        Dim gformtype, userorderby As String
        userorderby = "porder asc"
        Dim datarows2() As DataRow
        If FieldCode = "Q" Then
            userorderby = "porderg asc"
            datarows2 = iXmlProvider.SelectRecords("apfieldquery", SQLstr, userorderby)
        Else
            datarows2 = iXmlProvider.SelectRecords("apfield", SQLstr, userorderby)
        End If
        gformtype = ""

        Dim datarow_apmodel, datarow2 As DataRow
        For Each datarow2 In datarows2
            ' Each field row triggers its own lookup of the parent model by pgid; that model's
            ' codept decides both the editor page and which name column is shown.
            datarow_apmodel = iXmlProvider.SelectSingleRecord("apmodel", datarow2("pgid"))
            str1 += "<tr><td style='width:8px;'></td><td id='apfield_" + datarow2("fid") + "'>"
            str1 = str1 & "<img src='images/s_submenu3.gif'>&nbsp;<u>"
            If FieldCode = "Q" Then
                str1 += datarow2("porderg") + "</u>&nbsp"
            Else
                str1 += datarow2("porder") + "</u>&nbsp"
            End If

            ' informtype is lower-cased, so "QU" and "qu" both fall into the first case. Codept
            ' "19" or "12" sends g and qu groups to the gen09 editor, and "17" or "12" does the
            ' same for bg.
            Select Case LCase(informtype)
                Case "g", "qu"
                    If datarow_apmodel("codept") = "19" Or datarow_apmodel("codept") = "12" Then
                        gformtype = "gen09fieldg.aspx"
                    Else
                        gformtype = "gen01fieldg.aspx"
                    End If
                Case "b"
                    If FieldCode = "Q" Then
                        gformtype = "gen08fieldg.aspx"
                    Else
                        gformtype = "gen09fieldgf.aspx"
                    End If
                Case "bg"
                    If datarow_apmodel("codept") = "17" Or datarow_apmodel("codept") = "12" Then
                        gformtype = "gen09fieldgf.aspx"
                    Else
                        gformtype = "gen01fieldg.aspx"
                    End If
                Case "f", "bf"
                    gformtype = "gen01fieldf.aspx"
                Case "tj"
                    gformtype = "gen02field.aspx"
                Case "r"
                    If FieldCode = "Q" Then
                        gformtype = "gen08fieldg.aspx"
                    Else
                        gformtype = "ReportField.aspx"
                    End If
                Case "rs", "cr"
                    gformtype = "gen08fieldg.aspx"
            End Select
            gformtype += "?pid=" + datarow2("pid") + "&pgid=" + datarow2("pgid") + "&gid=" + datarow2("gid") + "&fid=" + datarow2("fid")
            ' The section code is passed on in lower case, so "Q" becomes menucode=q and "C"
            ' becomes menucode=c; plain field lists add no menucode.
            If FieldCode <> "" Then
                gformtype = gformtype & "&menucode=" & LCase(FieldCode)
            End If


            str1 = str1 & "<a href='" & gformtype & "'"
            str1 += " target=right title=" + datarow2("fid") + ">"
            ' For codept "19" or "05", content fields show fnameg instead of fname. Query fields
            ' always show fname with IsDisplayqr, and other fields show fname with isdisplay.
            If datarow_apmodel("codept") = "19" Or datarow_apmodel("codept") = "05" Then
                If FieldCode = "Q" Then
                    str1 += datarow2("fid") + "(" + Replace(datarow2("fname"), vbCrLf, "") + "-" + datarow2("IsDisplayqr") + ")"
                Else
                    str1 += datarow2("fid") + "(" + Replace(datarow2("fnameg"), vbCrLf, "") + "-" + datarow2("isdisplay") + ")"
                End If
            Else
                ' Line breaks are stripped from the name. A field F1 with fname Amount and display
                ' flag Y produces the link text "F1(Amount-Y)".
                str1 += datarow2("fid") + "(" + Replace(datarow2("fname"), vbCrLf, "") + "-" + datarow2(If(FieldCode = "Q", "IsDisplayqr", "isdisplay")) + ")"
            End If
            str1 = str1 & "</a></td></tr>"

        Next
    End Sub
End Class
