Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports Belneren.Web.Localization
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports Belneren.Web.DataAccess
Imports Belneren.Web.DataAccess.DbSelector
Imports Belneren.Web.Functions
Imports Belneren.Web.Session
Imports Belneren.Web.UI


Public Class genw_model2
    Inherits System.Web.UI.Page

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要修改此函数中的代码。请始终将您的用户代码放在 InitializeComponent 调用后面。
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs only on the first request, so on a postback the values the user typed are kept. It
    ''' fills the table list from the catalog of the configured database, copies pid from the query
    ''' string, and shows the matching approcess record's name. It also sets the date field to today
    ''' for the CN region.
    ''' </summary>
    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            Dim sSql As String


            ' SQL Server lists user tables ('U') and views ('V') from sysobjects. PostgreSQL
            ' unions the public-schema tables and views. Any other database type falls through to
            ' the user_tables/user_views query. Only the SQL Server query is ordered by name.
            If DataBaseType = DBType.SQLServer Then
                sSql = "select name from sysobjects where (type = 'U' or type = 'V') order by name"
            ElseIf DataBaseType = DBType.PgSql Then
                sSql = "select tablename as name from pg_tables where schemaname='public' union select viewname from pg_views where schemaname='public'"
            Else
                sSql = "select table_name as name from user_tables union Select view_name from user_views"
            End If

            tbnamem.DataBind(sSql, True, iItemType.ItemIsString, "")

            pid.iValue = Request("pid")

            Dim approcess As DataRow = iXmlProvider.SelectSingleRecord("approcess", Request("pid"))
            processname.Text = approcess("name")
            Dim x As New iDateFunctions
            ddate.iValue = x.Today(iDateFunctions.RegionTime.CN_Region)
        End If
    End Sub
    ''' <summary>
    ''' Passes an empty string as the fourth argument because this page has only the main table
    ''' list. genw_model3 passes its second table list in that position.
    ''' </summary>
    Private Sub AddPgid()
        Business.AddApmodeg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, "", codeap.iValue, codept.iValue)
    End Sub

    ''' <summary>
    ''' Saves only when both pgid and name are non-empty; otherwise it shows the matching prompt. It
    ''' inserts panel1's fields into gen01model, then calls AddPgid. If the insert throws, AddPgid,
    ''' the session writes and the redirect are all skipped.
    ''' </summary>
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        If pgid.iValue <> "" Then
            If name.iValue <> "" Then
                Try
                    iXmlProcess.db_Insert(panel1, "gen01model")
                    label1.Text = "存档成功！"
                    AddPgid()
                    ' Stores pid and pgid in session as well as passing them in the query string
                    ' of the next page.
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                    ' Response.Redirect ends the response by raising ThreadAbortException. The
                    ' Catch below does run, but the abort is raised again after it, so the
                    ' redirect still goes out.
                    Response.Redirect("genw_modelg2.aspx?pid=" & pid.iValue & "&pgid=" & pgid.iValue)


                Catch ex As Exception
                    ' The exception text is HTML-encoded because the label writes its Text into
                    ' the page as raw markup.
                    label1.Text = "存档失败！程序代码 :" & pgid.iValue & " " & System.Web.HttpUtility.HtmlEncode(ex.Message)

                End Try
            Else
                label1.Text = "请输入程序名称!"
            End If
        Else
            label1.Text = "请输入程序代码!"
        End If


    End Sub

End Class
