Partial Public Class gen01Grid
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set by InitializeComponent from the license reader; Page_Load treats False as unlicensed and
    ''' sends an empty tree.
    ''' </summary>
    Private _licensed As Boolean = False
    ''' <summary>
    ''' Holds the whole tree as one HTML string. Page_Load and the insert_ routines append to it in
    ''' document order, and the result is sent to the browser as a JavaScript variable of the same
    ''' name.
    ''' </summary>
    Public str1 As String = ""
    Private Sub InitializeComponent()
        Dim license As New Belneren.Web.BelnerenLicense.iLicenseReader
        _licensed = license.isActivate
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitializeComponent()
        ' If the main product version differs from the model version constant, or the license is
        ' inactive, str1 is registered while still empty and the page stops before reading any
        ' records.
        If New Belneren.Web.BelnerenLicense.iLicenseReader().ProductVersionMain() <> Belneren.Web.BelnerenLicense.iModelVersion.VERSION_NO Or _licensed = False Then
            Page.ClientScript.RegisterStartupScript(Me.GetType, "treetable", "<script language='javascript'>" & vbCrLf & _
            "var str1=""" & Replace(str1, vbCrLf, "") & """;" & vbCrLf & _
            "</script>" & vbCrLf)
            Exit Sub
        End If
        ' Reads every process row except the one whose pid is GEN, ordered by porder. Each row
        ' becomes one top-level row of the menu table.
        Dim drs As DataRow() = Web.DataAccess.iXmlProvider.SelectRecords("approcess", "pid<>'GEN'", "porder asc")
        Dim dr As DataRow
        Dim classvalue As String
        str1 &= "<table id='MenuTable' border='0'>"
        For Each dr In drs
            str1 += "<tr><td style='width:0px;'></td><td id='approcess_" + dr("pid") + "'>"
            ' A process opens only when npg is apmodelg and its pid equals the pid kept in
            ' session. The same test after the row decides whether its menu rows are nested under
            ' it.
            If Request.QueryString("npg") = "apmodelg" And Session("gen01_pid") = dr("pid") Then
                classvalue = "one_open"
            Else
                classvalue = "one_close"
            End If
            ' The image id img_approcess_<pid> pairs with the cell id approcess_<pid>, and
            ' showhide receives the child table name and that pid.
            str1 += "<img src='images/" + classvalue + ".gif' id=img_approcess_" + dr("pid") + " style='cursor:pointer' onclick=showhide('" + "apmenu" + "','" + dr("pid") + "')>"
            str1 += "<img src='images/s_menu.gif' style='cursor:pointer' alt='" + Web.Utility.iMessage.GetString("gen01g_doubleclick") + "' ondblclick=UpdateNodes('" + "apmenu" + "','" + dr("pid") + "')> "
            str1 += dr("porder")
            str1 += "<a href='gen01Process.aspx?pid=" + dr("pid") + "&mode=gen' target=right title='" + dr("pid") + "'>" + _
            Server.HtmlEncode(dr("name").ToString()) + "(" + dr("pid") + ")" + _
            "</a>"
            str1 &= "</td></tr>"
            If Request.QueryString("npg") = "apmodelg" And Session("gen01_pid") = dr("pid") Then
                ' This runs after the process row is closed, so the nested table sits in its own
                ' row directly below it.
                insert_apmenu(dr("pid"))
            End If
        Next
        str1 &= "</table>"
        ' Line breaks are removed. Backslashes are doubled before quotes are escaped, so the
        ' backslashes added for quotes are not doubled again. For example, a"b\c becomes a\"b\\c.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", "var str1=""" & Replace(Replace(Replace(str1, vbCrLf, ""), "\", "\\"), """", "\""") & """;" & vbCrLf, True)
    End Sub
    ''' <summary>
    ''' Writes the nested table for one process. First comes an optional no-code group for models
    ''' whose menu code matches none of the process's menus. Then comes one row per menu, and the
    ''' selected group also lists its models.
    ''' </summary>
    Private Sub insert_apmenu(ByVal inpid As String)
        Dim crirec As String = "pid='" & inpid & "'"
        Dim classvalue As String
        Dim drs As DataRow() = Web.DataAccess.iXmlProvider.SelectRecords("apmenu", crirec, "porder asc")
        Dim records As DataRow()
        str1 &= "<tr><td style='width:0px;'></td>"
        str1 &= "<td><table id='tb_approcess_" & inpid & "' border='0'>"
        'apmenucode的選單 


        Dim apmenucode As String = ""
        Try
            ' This is the menu code of the model kept in session. If the lookup fails, the code
            ' stays empty, and the no-code group becomes the selected one.
            apmenucode = Web.DataAccess.iXmlProvider.SelectSingleRecord("apmodel", Session("gen01_pgid"))("apmenucode")
        Catch ex As Exception

        End Try
        crirec = "pid='" & inpid & "'"
        records = Web.DataAccess.iXmlProvider.SelectRecords("apmenu", "pid='" & inpid & "'", "porder asc")
        Dim dr As DataRow
        For Each dr In records
            ' The filter excludes every menu code of the process. For example, codes A and B give
            ' pid='P' and apmenucode<>'A' and apmenucode<>'B'.
            crirec += " and apmenucode<>'" + dr("code") + "'"

        Next
        records = Nothing
        Dim dv As DataView = Web.DataAccess.iXmlProvider.GetDataView("apmodel", crirec, "porder asc")
        ' The no-code group is written only when such models exist. Its ids end with an empty code
        ' after the underscore.
        If dv.Count > 0 Then
            str1 &= "<tr><td style='width:8px;'></td><td id='apmenu_" & inpid & "_'>"
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And apmenucode = "" Then
                classvalue = "one_open"
            Else
                classvalue = "one_close"
            End If
            str1 &= "<img src='images/" & classvalue & ".gif' id='img_apmenu_" & inpid & "_' style='cursor:pointer' onclick=showhide('apmodel','" & inpid & "')>"
            str1 &= "<font color='#372aa3'><b>" & Web.Utility.iMessage.GetString("none_code") & "</b></font>"
            str1 &= "</td></tr>"
            ' The models are listed only for npg apmodel or apmodelg. With apfield, only the icon
            ' is shown open.
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg") And apmenucode = "" Then
                insert_apmodel(inpid, "")
            End If
        End If
        dv = Nothing
        For Each dr In drs
            str1 += "<tr><td style='width:8px;'></td><td id='apmenu_" + dr("pid") + "_" + dr("code") + "'>"
            If (Request.QueryString("npg") = "apmodelg" Or Request.QueryString("npg") = "apfield") And apmenucode = dr("code") Then
                classvalue = "one_open"
            Else
                classvalue = "one_close"
            End If
            str1 += "<img src='images/" + classvalue + ".gif' id=img_apmenu_" + inpid + "_" + dr("code") + " style='cursor:pointer' onclick=showhide('" + "apmodel" + "','" + inpid + "'," + "'" & dr("code") & "')>"
            str1 += "<font color='#372aa3'><b>" + Server.HtmlEncode(dr("name").ToString()) + "</b></font>"
            str1 &= "</td></tr>"
            If (Request.QueryString("npg") = "apmodel" Or Request.QueryString("npg") = "apmodelg") And apmenucode = dr("code") Then
                insert_apmodel(inpid, dr("code"))
            End If
        Next
        str1 &= "</table></td></tr>"
    End Sub
    ''' <summary>
    ''' Lists the models of one process under one menu. An empty MenuCode selects the models
    ''' matching none of the process's menu codes, using the same exclusion filter as insert_apmenu.
    ''' </summary>
    Private Sub insert_apmodel(ByVal inpid As String, ByVal MenuCode As String)
        Dim crirec As String = "pid='" & inpid & "' and apmenucode='" & MenuCode & "'"
        Dim drs As DataRow()
        If MenuCode = "" Then
            crirec = "pid='" & inpid & "'"
            Dim records As DataRow()
            records = Web.DataAccess.iXmlProvider.SelectRecords("apmenu", "pid='" & inpid & "'", "porder asc")
            Dim dr As DataRow
            For Each dr In records
                crirec += " and apmenucode<>'" + dr("code") + "'"
            Next
            records = Nothing
        End If
        drs = Web.DataAccess.iXmlProvider.SelectRecords("apmodel", crirec, "porder asc")
        str1 &= "<tr><td style='width:0px;'></td>"
        ' The id tb_apmenu_<pid>_<code> matches the group cell id apmenu_<pid>_<code>. With an
        ' empty code, both ids end in an underscore.
        str1 &= "<td><table id='tb_apmenu_" & inpid & "_" & MenuCode & "' border='0'>"
        Dim dr1 As DataRow
        For Each dr1 In drs
            str1 += "<tr><td style='width:8px;'></td><td id='apmodel_" + dr1("pgid") + "' >"
            str1 += "<img src='images/s_submenu.gif' alt='" + Web.Utility.iMessage.GetString("gen01g_doubleclick") + "' >" + "&nbsp;<u>" + dr1("porder") + "</u>&nbsp"
            ' Models with codept st link to gen02.aspx, and all others link to gen01Form.aspx.
            ' Both open in the right frame.
            If dr1("codept") = "st" Then
                str1 += "<a href='gen02.aspx?pgid=" + dr1("pgid") + "&pid=" + dr1("pid") + "' target=right title=" + dr1("pgid") + ">"
            Else
                str1 += "<a href='gen01Form.aspx?pgid=" + dr1("pgid") + "&pid=" + dr1("pid") + "' target=right title=" + dr1("pgid") + ">"
            End If
            ' An isdisplay value of '0' shows the name in green. Any other value shows it plain.
            If dr1("isdisplay") = "0" Then
                str1 += "<font color='green'>" + Server.HtmlEncode(dr1("name").ToString()) + "(" + dr1("pgid") + ")</font>"
            Else
                str1 += Server.HtmlEncode(dr1("name").ToString()) + "(" + dr1("pgid") + ")"
            End If
            str1 &= "</a>"
            str1 &= "</td></tr>"
        Next
        str1 &= "</table></td></tr>"
    End Sub
End Class
