' Edit form for one model record of the gen01model schema, working in a right frame beside the
' gen01g.aspx list in the left frame. The first load fills the progress dropdown from approcess.
' It then either loads an existing record into panel1, or, when npg=newload, prepares a blank form
' with today's date and the last used pid. On that first load it keeps pid and pgid in Session and
' the original pid in the hidden oPid. Save inserts (plus a group record through addapmodeg) or
' updates. An update pushes the table name to the apmodelg children and, if pid changed, cascades
' the new pid to children and their apfield rows. Save and Delete both register a script that
' reloads the left frame.
Imports System.Data.SqlClient
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports Belneren.Web.Data
Imports Belneren.Web.Message
Imports Belneren.Web.Functions

Public Class gen02model
    Inherits System.Web.UI.Page

    Protected WithEvents btnhandle1 As Global.System.Web.UI.UserControl
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents name As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList
    Protected WithEvents ddate As Global.Belneren.Web.UI.WebControls.iTextBoxDate
    Protected WithEvents codept As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents oPid As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents codeap As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents tbnamem As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents panel1 As Global.Belneren.Web.UI.WebControls.iPanel

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器代码
        InitializeComponent()
    End Sub

#End Region

    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' btnhandle1 is declared as a plain UserControl, so this assignment converts at run time
        ' and needs the control on the page to be a btnbf.
        Dim btn As btnbf = btnhandle1
        Dim controller As New Belneren.Web.Modular.XmlDB

        If Not IsPostBack Then

            btn.DataSchema = "gen01model"
            '以dataview绑定进度的下拉列表框
            Dim strWhere As String = ""
            ' An empty where clause takes every approcess row, listed by porder.
            Me.pid.DataBind(iXdb.GetDataView("approcess", strWhere, "porder asc"), True, iItemType.ItemIsString, "")

            If Request.QueryString("npg") <> "newload" Then
                Try
                    controller.db_Query(panel1, btn.DataSchema, Request.QueryString) '显示数据
                    btn.MsgBox(iMessage.GetMessage("0021", ""), PageMode.Edit, "")
                    ' These session values outlive the request: the newload branch below restores
                    ' pid from them, and Save refreshes both.
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                    '根据pgid找数据
                    Dim drms As DataRow() = iXdb.SelectRecords("apmodelg", "pgid='" & Replace(pgid.iValue, "'", "''") & "'", "gid asc")
                    Dim drm As DataRow
                    ' Each row overwrites tbnamem, so with gid ascending the highest-gid row's
                    ' tbname is the one shown.
                    For Each drm In drms
                        Me.tbnamem.iValue = drm("tbname")
                    Next
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.NoSet, "")
                End Try
                ' The original pid kept in the hidden field lets Save detect a move to another
                ' progress; it is set even when loading failed.
                Me.oPid.Value = pid.iValue
            Else
                Dim td As New iDateFunctions
                Me.ddate.iValue = td.Today(iDateFunctions.RegionTime.CN_Region)
                Me.pid.iValue = Session("gen01_pid")
            End If
        Else '如果是回传
            Dim functionAfterName As String = "apmodelg"
            Dim [cstr] As String
            Select Case btn.btnid '判断哪一个按钮激活的回传
                Case ButtionID.Save   '如果按下保存按钮 
                    If btn.PGmode = PageMode.Add Then '如果是新增模式
                        Try
                            controller.db_Insert(panel1, btn.DataSchema) '新增记录
                            ' Runs only after db_Insert returns without an exception.
                            AddPgid()   '添加模型过程
                            btn.MsgBox(iMessage.GetMessage("0015", ""), PageMode.Edit, "")
                        Catch ex As Exception
                            btn.MsgBox(ex.Message, PageMode.Add, "")
                        End Try
                        ' Session is refreshed whether or not the insert succeeded.
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                    ElseIf btn.PGmode = PageMode.Edit Then
                        Dim dr As DataRow
                        Try
                            ' On failure dr stays Nothing, so the child-row changes below are
                            ' skipped.
                            dr = controller.db_Update(panel1, btn.DataSchema) '更新记录
                            btn.MsgBox(iMessage.GetMessage("0015", ""), PageMode.Edit, "")
                        Catch ex As Exception
                            btn.MsgBox(ex.Message, PageMode.Edit, "")
                        End Try
                        If Not dr Is Nothing Then
                            '改变过程改变名称、所属进度，结构
                            Dim pdr As DataRow
                            Dim gdrs() As DataRow
                            Dim gdr As DataRow
                            For Each pdr In dr.GetChildRows("apmodelapmodelg")
                                pdr("tbname") = tbnamem.iValue
                            Next '改过程的名称

                            ' If the record loaded with pid "P1" is saved as "P2", every apmodelg
                            ' child and each of its apfield rows is set to "P2".
                            If oPid.Value <> pid.iValue Then
                                '改过程所属进度
                                For Each pdr In dr.GetChildRows("apmodelapmodelg")
                                    pdr("pid") = pid.iValue '改组
                                    gdrs = pdr.GetChildRows("apmodelgapfield")
                                    '改字段
                                    For Each gdr In gdrs
                                        gdr("pid") = pid.iValue
                                    Next
                                Next
                            End If
                        End If

                    End If
                    ' Built for any Save, whatever its outcome, so the left frame reloads at the
                    ' group list.
                    [cstr] = "<script language='javascript'>" & vbCrLf
                    [cstr] += "parent.frames.left.document.location.href='gen01g.aspx?npg=" & functionAfterName & "';" & vbCrLf
                    [cstr] += "</script>" & vbCrLf
                Case ButtionID.Delete '如果按下删除按钮
                    '删除主记录、包括子记录
                    Try
                        controller.db_Delete(panel1, btn.DataSchema) '删除记录
                        ' Only a successful delete switches the left frame to the model list; on
                        ' failure it reloads with apmodelg.
                        functionAfterName = "apmodel"
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit, "")
                    End Try
                    [cstr] = "<script language='javascript'>" & vbCrLf
                    [cstr] += "parent.frames.left.document.location.href='gen01g.aspx?npg=" & functionAfterName & "';" & vbCrLf
                    ' Resets the right frame to a blank form for a new record.
                    [cstr] += "parent.frames.right.document.location.href='gen02model.aspx?npg=newload';" & vbCrLf
                    [cstr] += "</script>" & vbCrLf
                    '激活左边过程明细页面
            End Select
            ' For buttons other than Save and Delete, [cstr] is still unset when it is registered
            ' here.
            Page.RegisterStartupScript("closed", [cstr])
        End If
    End Sub

    ''' <summary>
    ''' Creates the related group record through addapmodeg from the form's pid, pgid, table name,
    ''' codeap and codept, passing an empty string in the fourth position.
    ''' </summary>
    Private Sub AddPgid()
        Dim modelg As New addapmodeg
        modelg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, "", codeap.iValue, codept.iValue)
    End Sub

End Class
