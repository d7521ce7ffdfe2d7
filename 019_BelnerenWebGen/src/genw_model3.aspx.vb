Imports System.Web.UI.WebControls
Imports System.IO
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


Public Class genw_model3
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
    ''' Same first-load setup as genw_model2, but it lists base tables only, with no views. All
    ''' three queries are ordered by name. The same list feeds both tbnamem and tbnames.
    ''' </summary>
    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            Dim sSql As String


            If DataBaseType = DBType.SQLServer Then
                sSql = "select name from sysobjects where type = 'U' order by name"
            ElseIf DataBaseType = DBType.PgSql Then
                sSql = "select tablename as name from pg_tables where schemaname='public' order by tablename"
            Else
                sSql = "select table_name as name from user_tables order by table_name"
            End If

            tbnamem.DataBind(sSql, True, iItemType.ItemIsString, "")
            tbnames.DataBind(sSql, True, iItemType.ItemIsString, "")

            pid.iValue = Request("pid")

            Dim approcess As DataRow = iXmlProvider.SelectSingleRecord("approcess", Request("pid"))
            processname.Text = approcess("name")
            Dim x As New iDateFunctions
            ddate.iValue = x.Today(iDateFunctions.RegionTime.CN_Region)
        End If
    End Sub
    Private Sub AddPgid()
        Business.AddApmodeg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue)
    End Sub

    ''' <summary>
    ''' After a successful save, codept decides the next step. "01", "06", "02" and "07" store pid
    ''' and pgid in session and redirect to genw_modelg1.aspx. "03" and "05" stay on this page and
    ''' generate the code page. Any other value leaves only the success label.
    ''' </summary>
    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click

        If pgid.iValue <> "" Then

            If name.iValue <> "" Then
                Try
                    iXmlProcess.db_Insert(panel1, "gen01model")
                    label1.Text = "存档成功！"
                    AddPgid()

                    Select Case codept.iValue
                        Case ("01"), ("06"), ("02"), ("07")
                            Session("gen01_pid") = pid.iValue
                            Session("gen01_pgid") = pgid.iValue
                            Response.Redirect("genw_modelg1.aspx?pid=" & pid.iValue & "&pgid=" & pgid.iValue)

                        Case ("03"), ("05")
                            GeneratePag()
                    End Select

                Catch ex As Exception
                    label1.Text = "存档失败！程序代码 :" & pgid.iValue & " " & System.Web.HttpUtility.HtmlEncode(ex.Message)
                End Try
            Else
                label1.Text = "请输入程序名称!"
            End If
        Else
            label1.Text = "请输入程序代码!"
        End If


    End Sub


    ''' <summary>
    ''' Finds a gid for this pgid in apmodelg and checks whether the page file for it already
    ''' exists. If the file exists, it emits a startup script that shows iscoverDiv instead of
    ''' generating. Otherwise it calls GeneratePage and shows the returned text.
    ''' </summary>
    Private Sub GeneratePag()
        Dim gp As New GenerateCode
        Dim filter, s As String

        ' Doubles single quotes so pgid stays inside the filter's string literal, e.g. ab'c
        ' becomes pgid='ab''c'.
        filter = "pgid='" + Replace(pgid.iValue, "'", "''") + "'"
        Dim r As DataRow
        Dim fs(), gid As String

        ' Rows come sorted by gid ascending and each one overwrites gid, so the loop ends with the
        ' highest gid. With no rows, gid stays Nothing and String.Concat treats it as empty.
        For Each r In iXmlProvider.SelectRecords("apmodelg", filter, "gid asc")
            gid = r("gid")
        Next

        ' Builds the path as mapped parent folder + pid + "\" + gid + ".aspx". No separator is
        ' added between the mapped folder and pid.
        fs = New String() {Server.MapPath("..\"), pid.iValue, "\", gid, ".aspx"}
        If File.Exists(String.Concat(fs)) Then
            Dim vcls As String = "<script language=javascript> " & vbCrLf
            vcls += "iscoverDiv.style.display='block';" & vbCrLf
            vcls += "</script>" & vbCrLf
            Page.RegisterStartupScript("Showtable", vcls)
        Else
            gp.ServerMapPath = Server.MapPath("..\")
            s = gp.GeneratePage(pid.iValue, pgid.iValue, codept.iValue, Belneren.Web.Business.Business.Userid)
            GeneratePageLabel.Text = s
        End If
    End Sub


    ''' <summary>
    ''' Generates the page without the File.Exists check that GeneratePag makes, so GeneratePage is
    ''' called even when the file already exists.
    ''' </summary>
    Private Sub btnrun_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnrun.Click
        Dim gp As New GenerateCode
        gp.ServerMapPath = Server.MapPath("..\")
        Dim s As String = gp.GeneratePage(pid.iValue, pgid.iValue, codept.iValue, Belneren.Web.Business.Business.Userid)
        GeneratePageLabel.Text = s
    End Sub
End Class
