' Builds the current user's shortcut menu on the first request. It reads the pgid of each
' apfavorates row marked isshortcut='1' and takes the display name from the apmodel XML record.
' Each shortcut becomes a three-cell inner table whose onclick calls loadpg with the page handle,
' the pgid and the escaped name. The inner table is then wrapped in a new row of MenuGrid.
Imports Belneren.Web.UI.MenuComponents
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.OracleClient
Imports Belneren.Web.DataAccess


Public Class favmenu
    Inherits System.Web.UI.Page
 
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim db As BaseDataProvider
        Dim dt As DataTable
        Dim j As Integer
        'Put user code to initialize the page here
        Dim pgname As String
      
        If Not IsPostBack Then
            j = 0
            db = DbSelector.GetDbClass
            ' All three database branches send the same SQL. The user id is embedded with single
            ' quotes doubled, so O'Neil becomes O''Neil.
            If DbSelector.DataBaseType = DbSelector.DBType.SQLServer Then
                dt = db.GetDataTable("select pgid from apfavorates where userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "' and isshortcut='1'")

            ElseIf DbSelector.DataBaseType = DbSelector.DBType.Oracle Then
                dt = db.GetDataTable("select pgid from apfavorates where userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "' and isshortcut='1'")
            ElseIf DbSelector.DataBaseType = DbSelector.DBType.PgSql Then
                dt = db.GetDataTable("select pgid from apfavorates where userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "' and isshortcut='1'")
            End If
            ' The provider can be disposed here because the rows are already held in dt.
            db.Dispose()

            For Each row As DataRow In dt.Rows
                Dim pname As String
                Dim pg As String
                pname = iXmlProvider.SelectSingleRecord("apmodel", row("pgid"))("name")
                Dim mr As New TableRow '在爷爷级的TableRow里边添加gramdpa
                Dim mc As New TableCell '爷爷td

                ' Each shortcut is nested as MenuGrid row > cell > inner table. The inner table
                ' has a left edge cell, a text cell and a right edge cell.
                Dim dt2 As New Table   ' Create the son table
                Dim msr As New TableRow '在爸爸级的TableRow里边再添加son
                Dim msl As New TableCell '儿子td
                msl.CssClass = "submenuleftCell"
                msl.Width = 8
                msl.Height = 24
                msr.Cells.Add(msl)
                Dim msc As New TableCell '儿子td
                msc.Height = 24
                msc.Wrap = False
                msc.CssClass = "outsubMenu"
                msc.Text = pname
                msr.Cells.Add(msc)
                Dim msrc As New TableCell '儿子td
                msrc.CssClass = "submenurightCell"
                msrc.Width = 7
                msrc.Height = 24
                msr.Cells.Add(msrc)
                dt2.CellPadding = 0
                dt2.CellSpacing = 0
                dt2.Attributes("width") = "100%"
                dt2.Height = 22
                pgname = ModularService.GetPageType(row("pgid"))
                ' The page type from GetPageType selects the handle. The name's backslashes are
                ' doubled before quotes are escaped, so a\b'c becomes a\\b\'c and the added escape
                ' is not doubled again.
                pg = "javascript:loadpg('" + ModularService.GetPgHandle(pgname)
                pg = pg + ("','" + row("pgid") + "','" + Replace(Replace(pname, "\", "\\"), "'", "\'") + "')")
                dt2.Attributes("onclick") = pg
                ' On hover, all three cells switch to entersubMenu. On mouse-out, each cell gets
                ' back its own class, matching the classes set above.
                dt2.Attributes("onmouseover") = "this.rows(0).cells(0).className='entersubMenu';this.rows(0).cells(1).className='entersubMenu';this.rows(0).cells(2).className='entersubMenu'"
                dt2.Attributes("onmouseout") = "this.rows(0).cells(0).className='submenuleftCell';this.rows(0).cells(1).className='outsubMenu';this.rows(0).cells(2).className='submenurightCell';"
                dt2.Rows.Add(msr)
                mc.Controls.Add(dt2)
                mr.Cells.Add(mc)

                MenuGrid.Rows.Add(mr)
                j = j + 1
            Next
            dt.Dispose()

        End If
    End Sub

End Class
