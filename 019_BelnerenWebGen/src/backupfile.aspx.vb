' Lists backup files with the .bak extension found in the subfolders of a backup folder in the
' application root. On first load it creates that folder if it is missing, fills the pid list with
' the subfolder names and binds the grid. Changing the selection binds the grid again.
' generatedbtable rebuilds an in-memory table of the files on every call, and QueryAction sorts it
' newest first.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.IO
Imports System.Web.UI.WebControls
Public Class backupfile
    Inherits System.Web.UI.Page
    Dim pname As String
    Dim project As String
    Dim reportpath As String
    Dim constr As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim settings As New System.Configuration.AppSettingsReader
        If Not Page.IsPostBack Then

            Dim bpath As String = Request.PhysicalApplicationPath & "backup\"
            Dim di As DirectoryInfo = New DirectoryInfo(bpath)
            If Not di.Exists Then
                di.Create()
            End If
            ' Only subfolders become choices, and files lying directly in the backup folder are
            ' not listed. The value keeps the folder name as it is and only the shown text is
            ' upper-cased, because filtering compares against the real name.
            For Each fi As DirectoryInfo In di.GetDirectories()
                Dim item As New ListItem() With {.Value = fi.Name, .Text = fi.Name.ToUpper}
                pid.Items.Add(item)
            Next
            QueryAction()
        End If
    End Sub
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        QueryAction()
    End Sub
    Private Sub QueryAction()
        Dim dv As DataView
        Dim dt As DataTable = generatedbtable()
        dv = dt.DefaultView
        ' ddate is a string column, so the sort is textual. The yyyy/MM/dd HH:mm:ss format makes
        ' the text order match time order.
        dv.Sort = "ddate desc"
        IDataGrid1.DataSource = dv
        IDataGrid1.DataBind()
    End Sub

    Private Function generatedbtable() As DataTable
        Dim dt As New DataTable("tt")
        Dim dc As DataColumn
        dc = New DataColumn("bodyno", Type.GetType("System.Int32"))
        dc.AutoIncrement = False
        dc.AutoIncrementSeed = 1
        dc.AutoIncrementStep = 1
        dt.Columns.Add(dc)
        dt.Columns.Add(New DataColumn("rps", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ddate", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ftype", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("hpstr", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("Dir", Type.GetType("System.String")))
        Dim bpath As String = Request.PhysicalApplicationPath & "backup\"
        If Directory.Exists(bpath) Then
            Dim di As DirectoryInfo = New DirectoryInfo(bpath)
            '獲取所有數據庫信息
            For Each subdi As DirectoryInfo In di.GetDirectories()
                ' An empty selection lists the backups of every subfolder. Otherwise only the
                ' selected subfolder is read.
                If pid.SelectedValue <> "" AndAlso subdi.Name <> pid.SelectedValue Then Continue For
                Dim fis As FileInfo() = subdi.GetFiles("*.bak")
                For Each fi As FileInfo In fis
                    Dim dr As DataRow = dt.NewRow()
                    dr("rps") = fi.Name
                    dr("ddate") = fi.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss")
                    dr("ftype") = fi.Extension
                    ' Builds a link relative to this page, going one level up into the backup
                    ' folder. For example, file db1.bak in subfolder sales gives
                    ' ../backup/sales/db1.bak.
                    dr("hpstr") = "../backup/" & subdi.Name & "/" & fi.Name
                    dr("Dir") = subdi.Name
                    dt.Rows.Add(dr)
                Next
            Next
        End If

        Return dt
    End Function
End Class
