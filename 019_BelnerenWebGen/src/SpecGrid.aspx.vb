Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
''' <summary>
''' Title:  GEN Module,Function Development flow Tree
''' </summary>
Partial Public Class SpecGrid
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the whole tree markup as it is built; Page_Load, insert_apmenu and insert_apmodel all
    ''' append to this one string. The helpers must run at the point where Page_Load calls them, or
    ''' the nested rows end up under the wrong process.
    ''' </summary>
    Public str1 As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each approcess record except pids GEN and POP becomes one top-level row, in porder
        ' order.
        Dim col_apprj As DataRow() = iXmlProvider.SelectRecords("approcess", "pid<>'GEN' and pid<>'POP'", "porder asc")
        Dim r_apprj As DataRow
        Dim img1 As String
        str1 &= "<table id='MenuTable' border='0'>"
        For Each r_apprj In col_apprj
            '功能模块
            str1 += "<tr><td style='width:0px;'></td>" + _
            "<td id='approcess_" + r_apprj("pid") + "'>"
            ' A process is drawn open only when query string npg is apmodelg and the session's
            ' gen01_pid equals this row's pid. For example, npg=apmodelg with gen01_pid=ABC opens
            ' just the ABC row.
            If Request.QueryString("npg") = "apmodelg" And Session("gen01_pid") = r_apprj("pid") Then
                img1 = "one_open"
            Else
                img1 = "one_close"
            End If
            str1 += "<img src='images/" + img1 + ".gif' id=img_approcess_" + r_apprj("pid") + " style='cursor:pointer' onclick=showhide(" + "'" + "apmenu" + "'" + "," + "'" + r_apprj("pid") + "'" + ")>"
            str1 += "<img src='images/s_menu.gif' style='cursor:pointer' alt='" + iMessage.GetString("gen01g_doubleclick") + "' ondblclick=UpdateNodes(" + "'" + "apmenu" + "'" + "," + "'" + r_apprj("pid") + "'" + ")> "
            str1 += r_apprj("porder")
            str1 += "<a href='gen01Process.aspx?pid=" + r_apprj("pid") + "&mode=spec' target=right title=" + "'" + r_apprj("pid") + "'" + ">" + r_apprj("name") + "(" + r_apprj("pid") + ")" + "</a>"
            str1 &= "</td></tr>"
            '菜单内容
            If Request.QueryString("npg") = "apmodelg" And Session("gen01_pid") = r_apprj("pid") Then
                ' Only the open process gets its menu rows, and they are appended straight after
                ' its own row, before the next process.
                insert_apmenu(r_apprj("pid"))
            End If
        Next
        str1 &= "</table>"

        ' Line breaks are stripped so the markup fits inside one JavaScript string literal. The
        ' startup script then defines a client variable str1 holding it.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", "var str1=""" & Replace(str1, vbCrLf, "") & """;" & vbCrLf, True)

    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted literal in a filter expression; for
    ''' example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function FilterValue(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the nested table for one process. It first adds a group of the process's models whose
    ''' apmenucode matches none of its menus, then one row for each menu.
    ''' </summary>
    Private Sub insert_apmenu(ByVal inpid As String)
        Dim criteria, img1 As String
        criteria = "pid='" & FilterValue(inpid) & "'"
        Dim col_apmenu As DataRow() = iXmlProvider.SelectRecords("apmenu", criteria, "porder asc")
        str1 &= "<tr><td style='width:0px;'></td>"
        str1 &= "<td><table id='tb_approcess_" & inpid & "' border='0'>"

        Dim tree_cmd As String = ""
        Try
            ' tree_cmd is the menu code of the model named by session gen01_pgid. Any failure here
            ' is swallowed and leaves tree_cmd empty, so the unmatched-model group is treated as
            ' the selected one.
            tree_cmd = iXmlProvider.SelectSingleRecord("apmodel", Session("gen01_pgid"))("apmenucode")
        Catch ex As Exception

        End Try

        criteria = "pid='" & FilterValue(inpid) & "'"
        Dim r_col As DataRow() = iXmlProvider.SelectRecords("apmenu", "pid='" & FilterValue(inpid) & "'", "porder asc")
        Dim r As DataRow
        For Each r In r_col
            ' Adds one exclusion for each menu. With menus M1 and M2 the filter becomes pid='P'
            ' and apmenucode<>'M1' and apmenucode<>'M2', which finds models that belong to no menu
            ' of this process.
            criteria += " and apmenucode<>'" + FilterValue(r("code")) + "'"
        Next
        r_col = Nothing
        Dim col_apmodel As DataRow() = iXmlProvider.SelectRecords("apmodel", criteria, "porder asc")
        ' The group header is written only when at least one such model exists.
        If col_apmodel.Length > 0 Then
            str1 &= "<tr><td style='width:8px;'></td>" & _
            "<td id='apmenu_" & inpid & "_'>"
            ' The icon state and the model listing test different npg values. With apfield the
            ' icon opens but no models are listed, and with apmodel the models are listed under a
            ' closed icon.
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And tree_cmd = "" Then
                img1 = "one_open"
            Else
                img1 = "one_close"
            End If
            str1 &= "<img src='images/" & img1 & ".gif' id='img_apmenu_" & inpid & "_' style='cursor:pointer' onclick=showhide('apmodel','" & inpid & "','')>"
            str1 &= "<font color='#372aa3'><b>ゼだ摸</b></font>"
            str1 &= "</td></tr>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg") And tree_cmd = "" Then
                insert_apmodel(inpid, "")
            End If
        End If
        col_apmodel = Nothing
        For Each r In col_apmenu
            str1 += "<tr><td style='width:8px;'></td>" + _
            "<td id='apmenu_" + r("pid") + "_" + r("code") + "'>"
            ' Same rule as the group header, but tree_cmd is matched against this menu's code.
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And tree_cmd = r("code") Then
                img1 = "one_open"
            Else
                img1 = "one_close"
            End If
            str1 += "<img src='images/" + img1 + ".gif' id=img_apmenu_" + inpid + "_" + r("code") + " style='cursor:pointer' onclick=showhide(" + "'" + "apmodel" + "'" + "," + "'" + inpid + "'" + ",'" & r("code") & "')>"
            str1 += "<font color='#372aa3'><b>" + r("name") + "</b></font>"
            str1 &= "</td></tr>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg") And tree_cmd = r("code") Then
                insert_apmodel(inpid, r("code")) 'apmodel
            End If
        Next
        str1 &= "</table></td></tr>"
    End Sub

    ''' <summary>
    ''' Lists the models of a process under one menu. An empty MenuCode means models in none of the
    ''' process's menus, found with the same exclusion filter that insert_apmenu builds.
    ''' </summary>
    Private Sub insert_apmodel(ByVal inpid As String, ByVal MenuCode As String)
        Dim apmodel As DataRow(), apmenu As DataRow
        Dim criteria As String = "pid='" & FilterValue(inpid) & "' and apmenucode='" & FilterValue(MenuCode) & "'"
        If MenuCode = "" Then
            criteria = "pid='" & FilterValue(inpid) & "'"
            Dim r_col As DataRow() = iXmlProvider.SelectRecords("apmenu", "pid='" & FilterValue(inpid) & "'", "porder asc")
            For Each apmenu In r_col
                criteria += " and apmenucode<>'" + FilterValue(apmenu("code")) + "'"
            Next
            r_col = Nothing
        End If
        apmodel = iXmlProvider.SelectRecords("apmodel", criteria, "porder asc")
        str1 &= "<tr><td style='width:0px;'></td>"
        ' With an empty MenuCode the id ends in a trailing underscore, which follows the same
        ' apmenu_pid_code pattern as the group header's id.
        str1 &= "<td><table id='tb_apmenu_" & inpid & "_" & MenuCode & "' border='0'>"
        For Each r As DataRow In apmodel
            str1 += "<tr><td style='width:8px;'></td>" + _
            "<td id='apmodel_" + r("pgid") + "'>"
            str1 += "<img src='images/s_submenu.gif' alt='" + iMessage.GetString("gen01g_doubleclick") + "' >&nbsp;<u>" + r("porder") + "</u>&nbsp"
            ' Each model links to SpecForm.aspx in the right frame, passing its pgid and pid.
            str1 += "<a href='SpecForm.aspx?pgid=" + r("pgid") + "&pid=" + r("pid") + "' target=right title=" + r("pgid") + ">" + r("name") + "(" + r("pgid") + ")" + "</a>"
            str1 &= "</td></tr>"
        Next
        str1 &= "</table></td></tr>"
    End Sub

End Class
