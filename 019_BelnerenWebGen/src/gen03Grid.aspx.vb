' Builds a collapsible HTML tree of processes, their menus and their programs, and hands it to the
' browser as a JavaScript string variable named str1. Page_Load lists every approcess record
' except pid GEN in porder order. It expands only the process whose pid equals Session gen01_pid,
' and only when the query string npg is apmodelg. insert_apmenu writes that process's menu rows
' and can call insert_apmodel to write program links. All three methods append to the shared str1
' field, so the order of calls sets how the tables nest.
Imports System.Data
Imports System.Text
Imports Belneren.Web.Utility
Partial Public Class gen03Grid
    Inherits System.Web.UI.Page
    Public str1 As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strimg As String
        Dim rz As DataRow() = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("approcess", "pid<>'GEN'", "porder asc")
        '行首選單
        str1 &= "<table id='MenuTable' border='0'>"
        For Each mr As DataRow In rz
            '程式區塊選單符號及顏色顯示與否
            str1 += "<tr><td style='width:0px;'></td><td id='approcess_" + mr("pid") + "'>"
            ' A process shows the open icon only under the same condition that later expands its
            ' menus.
            If Request.QueryString("npg") = "apmodelg" And Session("gen01_pid") = mr("pid") Then strimg = "one_open" Else strimg = "one_close"
            str1 += "<img src='images/" + strimg + ".gif' id=img_approcess_" + mr("pid") + " style='cursor:pointer' onclick=showhide(" + "'" + "apmenu" + "'" + "," + "'" + mr("pid") + "'" + ")>"
            str1 += "<img src='images/s_menu.gif' style='cursor:pointer' alt='" + iMessage.GetString("gen01g_doubleclick") + "' ondblclick=UpdateNodes(" + "'" + "apmenu" + "'" + "," + "'" + mr("pid") + "'" + ")> "
            str1 += "<font color='#372aa3'><b>" + mr("porder")
            str1 += Server.HtmlEncode(mr("name").ToString()) + "(" + mr("pid") + ")</b></font>"
            str1 &= "</td></tr>"
            '程式區塊選單內容是否展開
            If Request.QueryString("npg") = "apmodelg" And Session("gen01_pid") = mr("pid") Then
                ' The nested menu table goes straight after this process row, before the next
                ' process is written, so the tree order matches the table order.
                insert_apmenu(mr("pid"))
            End If
        Next
        str1 &= "</table>"
        ' CrLf pairs are removed first. Backslashes are then doubled before quotes are escaped, so
        ' the backslashes added for quotes are not doubled again. For example, a"b becomes "a\"b".
        ' Any lone LF or CR left over turns into \n or \r.
        Dim str11 As String = "var str1=" & Chr(34) & Replace(Replace(Replace(Replace(Replace(str1, vbCrLf, ""), "\", "\\"), Chr(34), "\" & Chr(34)), vbLf, "\n"), vbCr, "\r") & Chr(34) & ";" & vbCrLf
        ' The last argument True makes the framework wrap str11 in script tags.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", str11, True)

    End Sub
    Private Sub insert_apmenu(ByVal inpid As String)
        Dim Pgrs() As DataRow, strcon As String = "pid='" & inpid & "'"
        Dim rs As DataRow() = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apmenu", strcon, "porder asc")
        Dim strimg As String, ac1 As String
        '列表首筆選單
        str1 &= "<tr><td style='width:0px;'></td>"
        str1 &= "<td><table id='tb_approcess_" & inpid & "' border='0'>"
        ''未選擇程式項目時亮出
        ac1 = ""
        ' If the program lookup throws, ac1 stays empty, and the code treats that the same as
        ' choosing the no-code group.
        Try
            ac1 = Belneren.Web.DataAccess.iXmlProvider.SelectDataRowProgramm(Session("gen01_pgid"))("apmenucode")
        Catch ex As Exception
        End Try
        ' This filter finds programs of this pid that belong to none of its menus. With menu codes
        ' A and B, it reads pid='X' and apmenucode<>'A' and apmenucode<>'B'.
        strcon = "pid='" & inpid & "'"
        Pgrs = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apmenu", "pid='" & inpid & "'", "porder asc")
        For Each pr2 As DataRow In Pgrs
            strcon += " and apmenucode<>'" + pr2("code") + "'"
        Next
        Pgrs = Nothing
        '==只產生處理過的函數
        strcon &= " and codeap='01' and isdisplay='1'" & _
                  " and codept<>'08' and codept<>'15' and codept<>'st' and codept<>'12'"
        Dim vgr As DataView
        vgr = Belneren.Web.DataAccess.iXmlProvider.GetDataViewProgramm(strcon, "porder asc")
        ' The no-code group row is written only when there are programs not assigned to any menu.
        If vgr.Count > 0 Then
            str1 &= "<tr><td style='width:8px;'></td><td id='apmenu_" & inpid & "_'>"
            ' The open icon checks for npg apmodelg or apfield. The expansion below checks for
            ' apmodel or apmodelg, so the two can disagree.
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And ac1 = "" Then strimg = "one_open" Else strimg = "one_close"
            ' The empty third argument to showhide marks the no-code group, matching the empty
            ' MenuCode passed to insert_apmodel.
            str1 &= "<img src='images/" & strimg & ".gif' id='img_apmenu_" & inpid & "_' style='cursor:pointer' onclick=showhide('apmodel','" & inpid & "','" & "'" & ")>"
            str1 &= "<font color='#372aa3'><b>" & iMessage.GetString("none_code") & "</b></font>"
            str1 &= "</td></tr>"
            '按下選單項目亮出作業選項
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg") And ac1 = "" Then
                insert_apmodel(inpid, "")
            End If
        End If
        vgr.Dispose()
        vgr = Nothing
        '列表選單項目
        For Each dr1 As DataRow In rs
            str1 += "<tr><td style='width:8px;'></td><td id='apmenu_" + dr1("pid") + "_" + dr1("code") + "'>"
            '按下選單項目亮出作業選項
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And ac1 = dr1("code") Then strimg = "one_open" Else strimg = "one_close"
            str1 += "<img src='images/" + strimg + ".gif' id=img_apmenu_" + inpid + "_" + dr1("code") + " style='cursor:pointer' onclick=showhide(" + "'" + "apmodel" + "'" + "," + "'" + inpid + "'" + ",'" & dr1("code") & "')>"
            str1 += "<font color='#372aa3'><b>" + Server.HtmlEncode(dr1("name").ToString()) + "</b></font>"
            str1 &= "</td></tr>"
            '按下選單項目亮出作業選項
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg") And ac1 = dr1("code") Then
                insert_apmodel(inpid, dr1("code"))
            End If
        Next
        str1 &= "</table></td></tr>"
    End Sub
    Private Sub insert_apmodel(ByVal inpid As String, ByVal MenuCode As String)
        '==只產生處理過的函數
        Dim strcon As String = "pid='" & inpid & "' and apmenucode='" & MenuCode & "' and codeap='01' and isdisplay='1'" & _
          " and codept<>'08' and codept<>'15' and codept<>'st' and codept<>'12'"
        ' With an empty MenuCode, the filter is rebuilt from pid and the menu-code exclusions
        ' only. The codeap, isdisplay and codept conditions therefore don't apply to this group.
        If MenuCode = "" Then
            strcon = "pid='" & inpid & "'"
            Dim rs As DataRow() = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apmenu", "pid='" & inpid & "'", "porder asc")
            For Each dr2 As DataRow In rs
                strcon += " and apmenucode<>'" + dr2("code") + "'"
            Next
            rs = Nothing
        End If
        Dim apr As DataTable = Belneren.Web.DataAccess.iXmlProvider.GetDataTableProgramm
        ' The filter is applied to the full program table, and the results are sorted by porder.
        Dim arr As DataRow() = apr.Select(strcon, "porder asc")
        str1 &= "<tr><td style='width:0px;'></td>"
        str1 &= "<td><table id='tb_apmenu_" & inpid & "_" & MenuCode & "' border='0'>"
        For Each pr As DataRow In arr
            str1 += "<tr><td style='width:8px;'></td><td id='apmodel_" + pr("pgid") + "' >"
            str1 += "<img src='images/s_submenu.gif' alt='" + iMessage.GetString("gen01g_doubleclick") + "' >&nbsp;<u>" + pr("porder") + "</u>&nbsp"
            ' Rows with codept st link to gen02.aspx. The first filter excludes st, so these rows
            ' can come only through the empty-MenuCode filter.
            If pr("codept") = "st" Then
                str1 += "<a href='gen02.aspx?pgid=" + pr("pgid") + "&pid=" + pr("pid") + "' target=right title=" + pr("pgid") + ">"
            Else
                str1 += "<a href='gen03Form.aspx?pgid=" + pr("pgid") + "&pid=" + pr("pid") + "' target=right title=" + pr("pgid") + ">"
            End If
            ' Rows with isdisplay 0 are shown in green. Like st rows, they can pass only the
            ' empty-MenuCode filter.
            If pr("isdisplay") = "0" Then
                str1 += "<font color='green'>" + Server.HtmlEncode(pr("name").ToString()) + "(" + pr("pgid") + ")</font>"
            Else
                str1 += Server.HtmlEncode(pr("name").ToString()) + "(" + pr("pgid") + ")"
            End If
            str1 &= "</a>"
            str1 &= "</td></tr>"
        Next
        str1 &= "</table></td></tr>"

        ' Only the table is disposed. The rows selected from it were already written into str1.
        apr.Dispose()
    End Sub
End Class
