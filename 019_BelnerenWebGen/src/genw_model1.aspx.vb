Imports Belneren.Web.Functions
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Belneren.Web.UI.WebControls

Public Class genw_model1
    Inherits System.Web.UI.Page

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '将所有用户代码放入下列函数中以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not IsPostBack Then
            Dim recpc As DataRow
            Dim sqlstr As String
            Dim ioDateFunctions As iDateFunctions
            ' The table-list query depends on the configured database type. SQL Server reads user
            ' tables from sysobjects, PostgreSQL reads the public schema from pg_tables, and any
            ' other type reads user_tables. Each query returns a column named name.
            If DbSelector.DataBaseType = DbSelector.DBType.SqlServer Then
                sqlstr = "select name from sysobjects where type = 'U'  order by name"
            ElseIf DbSelector.DataBaseType = DbSelector.DBType.PgSql Then
                sqlstr = "select tablename as name from pg_tables where schemaname='public' order by tablename"
            Else
                sqlstr = "select table_name as name from user_tables  order by table_name"
            End If
            ' Both drop-downs get the same list of table names.
            tbnamem.DataBind(sqlstr, True, iItemType.ItemIsString, "")
            tbnames.DataBind(sqlstr, True, iItemType.ItemIsString, "")

            pid.iValue = Request("pid")
            ' The process name is read from the approcess record keyed by pid, and the date field
            ' defaults to today in the CN region.
            recpc = iXmlProvider.SelectSingleRecord("approcess", Request("pid"))
            processname.Text = recpc("name")
            ioDateFunctions = New iDateFunctions
            'make new record ,default values
            ddate.iValue = ioDateFunctions.Today(iDateFunctions.RegionTime.CN_Region)

        End If
    End Sub

    ''' <summary>
    ''' 新增程序定义
    ''' </summary>
    Private Sub AddPgid()
        ' Passes the program id, the two chosen table names and the two code fields to the
        ' business layer.
        Business.AddApmodeg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue)
    End Sub

    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click

        ' Both the program code and the name must be non-empty before anything is saved.
        If pgid.iValue <> "" Then
            If name.iValue <> "" Then
                Try
                    ' The panel's fields are saved to gen01model first. Then AddPgid runs, the
                    ' session keys are set and the page redirects. An exception in any of these
                    ' steps reaches the Catch, which replaces the success text.
                    iXmlProcess.db_Insert(panel1, "gen01model")
                    Label1.Text = "存档成功！"
                    Call AddPgid()
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue

                    Response.Redirect("genw_modelg1.aspx?pid=" & pid.iValue & "&pgid=" & pgid.iValue)

                Catch ee As Exception
                    ' The exception message is HTML-encoded before it goes into the label.
                    Label1.Text = "存档失败！程序代码 :" & pgid.iValue & " " & System.Web.HttpUtility.HtmlEncode(ee.Message)
                End Try
            Else
                Label1.Text = "请输入程序名称!"
            End If
        Else
            Label1.Text = "请输入程序代码!"
        End If
    End Sub
End Class
