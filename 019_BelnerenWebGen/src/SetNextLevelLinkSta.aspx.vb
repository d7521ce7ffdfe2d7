' A popup page that has the user pick a value in three cascading dropdowns (pid, pgid, gid) and,
' on OK, writes a relative link for the chosen gid into two fields of the opener window and then
' closes. Each list is filtered by the selections above it, so every change rebinds the lists
' below in the order pid, pgid, gid. The SQLstr field carries the filter text for each of these
' bindings. When a gid arrives in the query string, its pgid and pid are looked up so that the
' whole chain can be restored.
Imports Belneren.Web.DataAccess

Public Class SetNextLevelLinkSta
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Starts empty on each request, so the first pid binding gets an unfiltered view; it is
    ''' reassigned before every later binding.
    ''' </summary>
    Dim SQLstr As String = ""

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted filter literal, for example O'Neil
    ''' becomes O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function FilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' pid is bound first because the pgid and gid filters below read its selected value.
            pid.DataBind(iXmlProvider.GetDataView("approcess", SQLstr, "porder asc"), True)
            Dim newid As String = ""
            If Not Request.QueryString("gid") Is Nothing Then
                Try
                    ' The incoming gid is mapped to its pgid and then to its pid, so the three
                    ' lists can be rebuilt around that gid.
                    newid = ModularService.GetPgid(Request.QueryString("gid"))
                    pid.iValue = ModularService.GetPid(newid)
                    SQLstr = "pid='" & FilterValue(pid.iValue) & "'"
                    pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True, , newid)
                    ' pgid.iValue is read only after pgid has been rebound, so the gid filter uses
                    ' that freshly bound list; formtype values f and bf are excluded.
                    SQLstr = "pid='" & FilterValue(pid.iValue) & "' and pgid='" & FilterValue(pgid.iValue) & "' and formtype<>'f' and formtype<>'bf'"
                    gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True, , Request.QueryString("gid"))
                Catch ex As Exception
                    ' On any failure, the error is traced and the lists are rebuilt without the
                    ' query-string values, starting from whatever pid holds.
                    System.Diagnostics.Trace.TraceError(ex.ToString())
                    SQLstr = "pid='" & FilterValue(pid.iValue) & "'"
                    pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
                    SQLstr = "pid='" & FilterValue(pid.iValue) & "' and pgid='" & FilterValue(pgid.iValue) & "' and formtype<>'f' and formtype<>'bf'"
                    gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
                End Try
            Else
                SQLstr = "pid='" & FilterValue(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
                SQLstr = "pid='" & FilterValue(pid.iValue) & "' and pgid='" & FilterValue(pgid.iValue) & "' and formtype<>'f' and formtype<>'bf'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new pid changes the pgid options, so pgid must be rebound before gid, whose filter depends
    ''' on it.
    ''' </summary>
    Protected Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        SQLstr = "pid='" & FilterValue(pid.iValue) & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
        SQLstr = "pid='" & FilterValue(pid.iValue) & "' and pgid='" & FilterValue(pgid.iValue) & "' and formtype<>'f' and formtype<>'bf'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
    End Sub

    Protected Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        SQLstr = "pid='" & FilterValue(pid.iValue) & "' and pgid='" & FilterValue(pgid.iValue) & "' and formtype<>'f' and formtype<>'bf'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
    End Sub

    Protected Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Dim linkScript As String = "var LinkStr='';" & vbCrLf
        Dim LinkUrl As String = ""
        ' With no gid selected, LinkStr stays '' and the opener fields are cleared.
        If gid.iValue <> "" Then
            Dim Apmodelg_DataTable As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid.iValue)
            ' When codeap is "01", codept picks a shared viewer page; otherwise the link is built
            ' from pid and gid, e.g. pid "abc", gid "x1" gives "../abc/x1.aspx".
            If Apmodelg_DataTable("codeap").ToString = "01" Then
                Select Case Apmodelg_DataTable("codept").ToString
                    Case "04"
                        LinkUrl = "../sta/ReportForm.aspx"
                    Case "05"           '自訂報表
                        ' A reporttype outside 01 to 06 leaves LinkUrl empty, so the link begins
                        ' with "?gid=".
                        If Apmodelg_DataTable("reporttype") = "01" Then  '細項
                            LinkUrl = "../sta/ReportViewWithCretiriaDetail.aspx"
                        ElseIf Apmodelg_DataTable("reporttype") = "02" Then  '群組
                            LinkUrl = "../sta/ReportViewWithCretiriaGroup.aspx"
                        ElseIf Apmodelg_DataTable("reporttype") = "03" Then  '單頁
                            LinkUrl = "../sta/ReportViewWithCretiriaSingle.aspx"
                        ElseIf Apmodelg_DataTable("reporttype") = "04" Then  '分析器
                            LinkUrl = "../sta/ReportViewWithCretiriaAnalyzer.aspx"
                        ElseIf Apmodelg_DataTable("reporttype") = "05" Then  '細項2
                            LinkUrl = "../sta/ReportViewWithCretiriaDetail2.aspx"
                        ElseIf Apmodelg_DataTable("reporttype") = "06" Then  'Chart
                            LinkUrl = "../sta/ReportViewWithCretiriaChart.aspx"
                        End If
                    Case "15"
                        LinkUrl = "../CrReport/CrReportViewer.aspx"
                    Case "08"
                        LinkUrl = "../RsReport/rsReportViewer.aspx"
                    Case Else
                        LinkUrl = "../common/headgrid.aspx"
                End Select
            Else
                LinkUrl = "../" & pid.iValue & "/" & gid.iValue & ".aspx"
            End If
            ' For example, codept "04" and gid "g7" give LinkStr='../sta/ReportForm.aspx?gid=g7&';
            ' the trailing & stays in the link.
            linkScript &= "LinkStr='" & LinkUrl & "?gid=" & gid.iValue & "&"
            If Apmodelg_DataTable("codept").ToString = "05" And Apmodelg_DataTable("codeap").ToString = "01" Then linkScript &= "RenderMode=link&"
            Apmodelg_DataTable = Nothing
            linkScript &= "'" & vbCrLf
        End If
        ' The opener page must contain elements with ids NextLevelLink and NextLevelLink2 for
        ' these assignments to succeed.
        linkScript &= "window.opener.document.getElementById('NextLevelLink').value=LinkStr;" & vbCrLf
        linkScript &= "window.opener.document.getElementById('NextLevelLink2').value=LinkStr;" & vbCrLf
        linkScript &= "window.close();" & vbCrLf
        ' Registered as a startup script, it runs once the postback response loads in the popup.
        ScriptManager.RegisterStartupScript(Me, GetType(String), "wcl", linkScript, True)
    End Sub
End Class
