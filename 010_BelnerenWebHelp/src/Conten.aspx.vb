Imports System.IO
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Public Class Conten : Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '将用户代码放入下面以初始化页
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pid As String = Request.QueryString("pid")
        Dim pgid As String = Request.QueryString("pgid")

        ' Both parameters must be non-empty, and a missing one reads as Nothing, which VB compares
        ' equal to "". pid also may not contain a colon or start with two slashes, with
        ' backslashes counted as slashes. Any other request falls back to the system overview
        ' page.
        If pid <> "" AndAlso pgid <> "" AndAlso pid.IndexOf(":") < 0 AndAlso Not pid.Replace("\", "/").StartsWith("//") Then
            ' A static page named pid/pgid.htm takes precedence over generated help. For example,
            ' pid=abc and pgid=x01 looks for abc/x01.htm under the application and redirects to it
            ' when it exists.
            If File.Exists(Server.MapPath(pid & "/" & pgid & ".htm")) Then
                Response.Redirect(pid & "/" & pgid & ".htm")
            Else
                WriteHelp(pgid)
            End If
        Else
            Response.Redirect("main/system.htm")
        End If

        '将用户代码放入下面以初始化页
    End Sub

    ''' <summary>
    ''' 程式的說明:設計器的說明維護(GEN0201)所寫的程式說明(apmodel.playmemo)與說明內容(aphelp:
    ''' 01操作說明、02主要說明依porder,圖在images/{pid}/;03為相關程式,連到其說明)。沒有此程式時為系統概述。
    ''' </summary>
    Private Sub WriteHelp(ByVal pgid As String)
        ' Only pgid is used to find the program; the image folder below uses the pid from this
        ' row, not the one in the query string.
        Dim program As DataRow = ModularService.GetApModel(pgid)
        If program Is Nothing Then
            Response.Redirect("main/system.htm")
            Return
        End If
        Dim pid As String = program("pid")
        Dim html As New StringBuilder
        html.Append("<!DOCTYPE html><html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" /><title>" & HttpUtility.HtmlEncode(pgid) & "</title></head><body>")
        html.Append("<h3>" & HttpUtility.HtmlEncode(iMessage.GetTitle(program("titlekey"), program("name"))) & "</h3>")
        html.Append("<p>" & HttpUtility.HtmlEncode(Convert.ToString(program("playmemo"))) & "</p>")
        ' Single quotes are doubled inside the filter text. Sorting by codetype then porder puts
        ' codes 01 and 02 before related-program links (03), each group in its own order.
        For Each row As DataRow In iXmlProvider.SelectRecords("aphelp", "pgid2='" & Replace(pgid, "'", "''") & "'", "codetype asc,porder asc")
            If Convert.ToString(row("codetype")) = "03" Then
                Dim other As DataRow = ModularService.GetApModel(Convert.ToString(row("pgidbefore")))
                ' The related program is linked back through this page with its own pid and pgid,
                ' and &amp; is the encoded parameter separator inside the attribute. A pgidbefore
                ' with no program row adds nothing.
                If other IsNot Nothing Then html.Append("<p><a href=""Conten.aspx?pid=" & HttpUtility.UrlEncode(other("pid")) & "&amp;pgid=" & HttpUtility.UrlEncode(other("pgid")) & """>" & HttpUtility.HtmlEncode(other("name")) & "</a> " & Convert.ToString(row("memo")) & "</p>")
            Else
                ' Each row not coded 03 writes its memo as a block, followed by an image from
                ' images/{pid}/ when imagepath is set.
                html.Append("<div>" & Convert.ToString(row("memo")) & "</div>")
                If Convert.ToString(row("imagepath")) <> "" Then html.Append("<img src=""images/" & pid & "/" & HttpUtility.UrlPathEncode(row("imagepath")) & """ alt="""" />")
            End If
        Next
        html.Append("</body></html>")
        Response.Write(html.ToString)
    End Sub

End Class
