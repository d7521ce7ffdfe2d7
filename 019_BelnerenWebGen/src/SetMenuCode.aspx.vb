' Edits the child menu entries stored under one parent id in the apmenu store. The parent id
' arrives in the query string on first load and is kept in ViewState. It filters both the read in
' QueryAction and the delete-then-rewrite in the save and delete handlers. The table dt is rebuilt
' on each postback from the grid's text boxes by BindGrid, so the grid carries the edits between
' requests. The composite key on Pid and Code makes a repeated code throw when rows are added.
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Partial Public Class SetMenuCode
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Created with each page instance, so it starts empty on every request.
    ''' </summary>
    Dim dt As New DataTable("qq")

    Public Sub New()
        Dim dcPid As New DataColumn("Pid", System.Type.GetType("System.String"))
        Dim dcCode As DataColumn
        Dim keys() As DataColumn
        dcCode = New DataColumn("Code", System.Type.GetType("System.String"))
        dt.Columns.Add(dcPid)
        dt.Columns.Add(dcCode)
        dt.Columns.Add(New DataColumn("Name", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("Status", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ParentCode", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("Porder", System.Type.GetType("System.String")))
        ' Pid plus Code is the key, so adding two rows with the same code under one pid throws a
        ' constraint error.
        keys = New DataColumn() {dcPid, dcCode}
        dt.PrimaryKey = keys
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此加入使用者程式碼以初始化網頁
        If Not IsPostBack Then
            Me.DataGrid1.Columns(1).HeaderText = iMessage.GetString("GEN01Model_SUBMENUCode")
            Me.DataGrid1.Columns(2).HeaderText = iMessage.GetString("GEN01Model_SUBMENUName")
            Me.DataGrid1.Columns(3).HeaderText = iMessage.GetString("GEN01Model_SUBMENUorder")

            ' Stored in ViewState so that postbacks still know the parent id.
            ViewState("Pid") = Request.QueryString("pid")
            QueryAction()
        End If
    End Sub

    Private Sub QueryAction()
        dt.Clear()
        Msg.Text = ""
        Dim mrc() As DataRow
        ' Single quotes are doubled so the id stays inside the quoted filter; O'K becomes
        ' pid='O''K'.
        mrc = iXmlProvider.SelectRecords("apmenu", "pid='" & Replace(CStr(ViewState("Pid")), "'", "''") & "'")
        For Each mr As DataRow In mrc
            dt.ImportRow(mr)
        Next
        Dim dv As DataView
        dv = dt.DefaultView
        ' Codes are strings, so the order is textual: "10" sorts before "9".
        dv.Sort = "Code"
        DataGrid1.DataSource = dv
        DataGrid1.DataBind()
    End Sub

    ''' <summary>
    ''' Rebuilds dt from the grid's text boxes. With "del", each row whose Del box is unchecked is
    ''' kept, even with an empty code. Any other mode keeps only rows with a non-empty code, which
    ''' drops a blank row left by an unfinished add.
    ''' </summary>
    Private Sub BindGrid(Optional ByVal PgMode As String = "")
        dt.Clear()
        If PgMode = "del" Then
            For Each dgi As DataGridItem In Me.DataGrid1.Items
                Dim ck As CheckBox
                ck = dgi.Cells(0).FindControl("Del")
                If ck.Checked = False Then
                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Pid") = ViewState("Pid")
                    dr("Code") = CType(dgi.FindControl("Code"), TextBox).Text
                    dr("Name") = CType(dgi.FindControl("Name"), TextBox).Text
                    dr("Status") = CType(dgi.FindControl("Status"), TextBox).Text
                    dr("Porder") = CType(dgi.FindControl("Porder"), TextBox).Text
                    dt.Rows.Add(dr)
                End If
            Next
        Else
            For Each dgi As DataGridItem In Me.DataGrid1.Items
                If (CType(dgi.FindControl("Code"), TextBox).Text <> "") Then
                    Dim dr As DataRow
                    dr = dt.NewRow()
                    dr("Pid") = ViewState("Pid")
                    dr("Code") = CType(dgi.FindControl("Code"), TextBox).Text
                    dr("Name") = CType(dgi.FindControl("Name"), TextBox).Text
                    dr("Status") = CType(dgi.FindControl("Status"), TextBox).Text
                    dr("Porder") = CType(dgi.FindControl("Porder"), TextBox).Text
                    dt.Rows.Add(dr)
                End If
            Next

        End If
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        BindGrid("save")
        Msg.Text = ""

        ' Every stored entry for this pid is removed and the grid's rows are written back, so the
        ' grid replaces the stored list rather than merging with it. If BindGrid throws on a
        ' duplicate code, this point is not reached.
        iXmlProvider.DeleteRecords("apmenu", "pid='" & Replace(CStr(ViewState("Pid")), "'", "''") & "'")

        ' Five slots in order: pid, code, name, an empty fourth field, and order; Status and
        ' ParentCode from dt are not written.
        Dim values(4) As Object
        For Each dr As DataRow In dt.Rows
            values(0) = ViewState("Pid")
            values(1) = dr("Code")
            values(2) = dr("Name")
            values(3) = ""
            values(4) = dr("Porder")
            iXmlProvider.AddRecord("apmenu", values)
        Next
        Msg.Text = "保存完成!"
        DataGrid1.DataSource = dt
        DataGrid1.DataBind()
    End Sub

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        ' Same rewrite as saving, but the rows kept are the unchecked ones.
        BindGrid("del")
        Msg.Text = ""
        iXmlProvider.DeleteRecords("apmenu", "pid='" & Replace(CStr(ViewState("Pid")), "'", "''") & "'")

        Dim values(4) As Object
        For Each dr As DataRow In dt.Rows
            values(0) = ViewState("Pid")
            values(1) = dr("Code")
            values(2) = dr("Name")
            values(3) = ""
            values(4) = dr("Porder")
            iXmlProvider.AddRecord("apmenu", values)
        Next
        DataGrid1.DataSource = dt
        DataGrid1.DataBind()
    End Sub
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Try
            Msg.Text = ""
            ' Drops any earlier blank row first, so the new empty code does not clash with another
            ' under the key.
            BindGrid()
            Dim dr As DataRow
            dr = dt.NewRow()
            dr("Pid") = ViewState("Pid")
            dr("Code") = ""
            dr("Name") = ""
            dr("Status") = "add"
            dr("Porder") = ""
            dt.Rows.Add(dr)
        Catch ex As Exception
            ' Reached when two grid rows share a code; rows added before the clash stay in dt and
            ' are still bound below.
            Msgbox("資料重複!")
        End Try
        DataGrid1.DataSource = dt
        DataGrid1.DataBind()
    End Sub
    Public Sub Msgbox(ByVal inmsg As String)
        Dim sb As String = "<script language=javascript>" & vbCrLf
        sb += "  try{" & vbCrLf
        sb += "     alert('" & inmsg & "');" & vbCrLf
        sb += "  }catch(e){}" & vbCrLf
        sb += "</script>" & vbCrLf
        ' With this fixed key, only the first alert registered in a request is sent.
        Page.ClientScript.RegisterClientScriptBlock(GetType(String), "ParentScript", sb)
    End Sub

    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' The next request builds a new table in the constructor.
        dt.Dispose()
    End Sub
End Class
