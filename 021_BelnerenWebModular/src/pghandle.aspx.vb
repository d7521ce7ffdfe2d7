Imports System.IO
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

''' <summary>
''' 程式容器(pghandle1/2/3/4/5/6/7/9/19/b/r/rs/s.aspx,選單以loadpg開啟 ?pgid=):依程式的頁面類型(apmodel.codept)
''' 排列程式的各頁(apmodelg依formtype g/f/bg/bf/b/r/tj/rs/cr),每頁用程式自己的頁面:apmodelg.formpage所指的頁面
''' (相對於/PID/,如ACT010101g.aspx、../PurchaseOrder/por0101g.aspx),或/PID/gid.aspx,都沒有時用/common/的通用頁面;
''' 單筆頁(f、bf)以npg=newload開成空白。
''' </summary>
Public Class pghandle
    Inherits System.Web.UI.Page

    Protected WithEvents Frames As System.Web.UI.WebControls.Literal

    '通用頁面與其框架名稱(Hdb.GenerateGrid的超連結以框架名稱為target)
    '批次(b)與報表(r)只有程式自己的頁面;分析tj、RS報表rs、水晶報表cr沒有時用/sta/、/RsReport/、/CrReport/的條件報表頁
    Private Shared ReadOnly FormTypes() As String = {"g", "f", "bg", "bf", "b", "r", "tj", "rs", "cr"}
    Private Shared ReadOnly CommonPages() As String = {"headgrid", "headform", "bodygrid", "bodyform", "", "", "../sta/ReportForm", "../RsReport/rsReportViewerWithCretiria", "../CrReport/CrReportViewerWithCretiria"}
    Private Shared ReadOnly FrameNames() As String = {"headgrid", "headform", "bodygrid", "bodyform", "batch", "report", "report", "report", "report"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A missing pgid or a failed lookup leaves apmodel Nothing; a lookup exception's message
        ' replaces the default not-found text.
        Dim pgid As String = Request.QueryString("pgid")
        Dim apmodel As DataRow = Nothing
        Dim notfound As String = iMessage.GetTitle("pghandle_NoProgram", "程式不存在") & ": " & pgid
        Try
            If pgid <> "" Then apmodel = ModularService.GetApModel(pgid)
        Catch ex As Exception
            notfound = ex.Message
        End Try
        If apmodel Is Nothing Then
            Frames.Text = "<div class=""msg"">" & HttpUtility.HtmlEncode(notfound) & "</div>"
            Return
        End If
        Dim pid As String = apmodel("pid")
        Dim codept As String = apmodel("codept")
        Dim pageType As PageType = ModularService.ReturnPageType(pgid, codept)
        Dim html As New StringBuilder
        Dim frameName As String
        ' One iframe per gid of each type, so two gids of one type give two frames with the same
        ' name.
        For i As Integer = 0 To FormTypes.Length - 1
            For Each gid As String In ModularService.GetGids(pgid, FormTypes(i))
                frameName = FrameNames(i)
                '左右排列(pghandle7)的單頁框架為formframe
                If FormTypes(i) = "f" And IsLeftRight(pageType) Then frameName = "formframe"
                Dim url As String = PageUrl(pid, gid, CommonPages(i))
                If url = "" Then Continue For
                ' Single-record pages open blank through npg=newload.
                If FormTypes(i) = "f" Or FormTypes(i) = "bf" Then url &= "&npg=newload"
                ' The URL is attribute-encoded; left-right layouts get class frameside, all others
                ' framerow.
                html.Append("<iframe name=""" & frameName & """ id=""" & frameName & """ src=""" & HttpUtility.HtmlAttributeEncode(url) & """ frameborder=""0"" class=""" & IIf(IsLeftRight(pageType), "frameside", "framerow") & """></iframe>")
            Next
        Next
        ' When no type yields a page, a message is shown instead of an empty container.
        If html.Length = 0 Then html.Append("<div class=""msg"">" & HttpUtility.HtmlEncode(iMessage.GetTitle("pghandle_NoPage", "程式沒有頁面") & ": " & pgid) & "</div>")
        Frames.Text = html.ToString
    End Sub

    ''' <summary>
    ''' 程式自己的頁面(formpage所指的頁面,或/PID/gid.aspx),沒有時為通用頁面(b、r沒有通用頁面,為"")
    ''' </summary>
    Private Function PageUrl(ByVal pid As String, ByVal gid As String, ByVal commonPage As String) As String
        Dim formpage As String = ModularService.GetFormPage(gid)
        ' A formpage without a slash is taken from the program's own folder, one with a slash is
        ' used as given; an empty formpage becomes just the folder, which fails the .aspx test
        ' below.
        If InStr(formpage, "/") = 0 Then formpage = "../" & pid & "/" & formpage
        For Each page As String In New String() {formpage, "../" & pid & "/" & gid & ".aspx"}
            ' The query part is cut off before checking for an existing .aspx file; the first
            ' candidate that passes wins and gets gid appended with ? or &.
            If page.Split("?"c)(0).EndsWith(".aspx") AndAlso File.Exists(Server.MapPath(page.Split("?"c)(0))) Then
                Return page & IIf(page.Contains("?"), "&", "?") & "gid=" & HttpUtility.UrlEncode(gid)
            End If
        Next
        If commonPage = "" Then Return ""
        ' Pid ACT, gid ACT010101g, no formpage, no ../ACT/ACT010101g.aspx file and common page
        ' headgrid give headgrid.aspx?gid=ACT010101g.
        Return commonPage & ".aspx?gid=" & HttpUtility.UrlEncode(gid)
    End Function

    ''' <summary>
    ''' True for the side-by-side page types, which switches the iframe class to frameside and names
    ''' the head form frame formframe.
    ''' </summary>
    Private Shared Function IsLeftRight(ByVal t As PageType) As Boolean
        Select Case t
            Case PageType.SingleLeftRight_A, PageType.SingleLeftRight_B, PageType.DoubleLeftRight_A, PageType.DoubleLeftRight_B, _
                 PageType.DoubleLeftRight_C, PageType.DoubleLeftRight_D, PageType.TabpeFormMul, PageType.TabpeFormSgl, PageType.TreeView
                Return True
        End Select
        Return False
    End Function

End Class
