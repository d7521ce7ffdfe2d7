Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports Belneren.Web.Localization
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Functions
Imports Belneren.Web.Session

Public Class genw_modelg1g
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要修改此函数中的代码。请始终将您的用户代码放在 InitializeComponent 调用后面。
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' There is no IsPostBack check, so the menu is rebuilt on every request, postbacks included.
    ''' Each apmodelg record matching both pid and pgid from the query string becomes one MenuTable
    ''' row, newest gid first.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim filter As String

        filter = "pid='" & Replace(Request("pid"), "'", "''") & "' and pgid='" & Replace(Request("pgid"), "'", "''") & "'"

        Dim groupRows As DataRow()
        Dim row As DataRow
        groupRows = iXmlProvider.SelectRecords("apmodelg", filter, "gid desc")
        Dim itc As iTableCell
        Dim itr As iTableRow

        For Each row In groupRows
            ' Each row gets a zero-width spacer cell and then a content cell. The content cell
            ' holds the icon and the link.
            itr = New iTableRow
            itc = New iTableCell
            itc.Width = Unit.Pixel(0)
            itr.Cells.Add(itc)

            itc = New iTableCell
            itr.Cells.Add(itc)

            itc.ID = "approcess_" + row("pid")
            MenuTable.Rows.Add(itr)


            itc.VerticalAlign = VerticalAlign.Middle
            itc.Text += "<img src='images/s_menu.gif' style='cursor:hand'> "

            ' The link opens gen01modelg.aspx in the rightw frame with pid, pgid, gid and parentg.
            ' Values go through UrlParam inside the href and through HtmlEncode for the title and
            ' link text.
            itc.Text += "<a href='gen01modelg.aspx?pid=" + UrlParam(Convert.ToString(row("pid"))) + "&pgid=" + UrlParam(Convert.ToString(row("pgid"))) + "&gid=" + UrlParam(Convert.ToString(row("gid"))) + "&parentg=genw_modelg1g' target=rightw title=""" + HttpUtility.HtmlEncode(Convert.ToString(row("gid"))) + """>" _
             + HttpUtility.HtmlEncode(Convert.ToString(row("gid"))) + "</a>"

        Next

    End Sub

    ''' <summary>
    ''' Looks up the apmodel record by pgid and picks the left-frame page from codeap: "01" gives
    ''' genw_fieldg and "02" gives genw_fieldg3. For any other codeap, n stays Nothing and the URL
    ''' starts with ".aspx". The script then reloads the right frame with a new gen01fieldg page and
    ''' the left frame with the chosen page.
    ''' </summary>
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click


        Dim dr As DataRow = iXmlProvider.SelectSingleRecord("apmodel", Request("pgid"))
        Dim n As String
        Select Case dr("codeap")
            Case "01"
                n = "genw_fieldg"
            Case "02"
                n = "genw_fieldg3"
        End Select
        Dim vcls As String = "<script language='javascript'>" & vbCrLf
        vcls += "parent.frames.rightw.document.location.href='gen01fieldg.aspx?npg=newload';" & vbCrLf
        vcls += "parent.frames.leftw.document.location.href='" & n & ".aspx?pid=" & UrlParam(Request("pid")) & "&pgid=" & UrlParam(Request("pgid")) & "';" & vbCrLf
        vcls += "</script>" & vbCrLf
        Page.RegisterStartupScript("reloadrole", vcls)
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing. Otherwise it URL-encodes the value and also turns apostrophes into
    ''' %27, because UrlEncode leaves them as they are and these values sit inside single-quoted
    ''' attributes and script strings. For example, a b'c becomes a+b%27c.
    ''' </summary>
    Private Function UrlParam(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return HttpUtility.UrlEncode(value).Replace("'", "%27")
    End Function
End Class
