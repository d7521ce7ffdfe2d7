' Builds the main menu into tbmainmenu, only when IsPostBack is false: a header row, one row per
' top-level process, then a footer row. The superuser sees every approcess row, ordered by porder.
' Any other user's pgids with checking='1' are read from apuserright through the database
' provider. Those pgids select apmodel rows, and the pid values of those rows select the approcess
' rows. Each menu item passes its pid to the client-side showtable on mouse enter.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Belneren.Web
Imports System.Web
Imports System.Data
Imports Belneren.Web.DataAccess
Public Class a
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
    Protected WithEvents tbmainmenu As System.Web.UI.WebControls.Table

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
        If Not IsPostBack Then
            Dim mainPids As DataRow()
            Dim Pids As String
            Dim SubmenuPid As DataRow()

            ' An exact string match on the user id picks the unfiltered path.
            If Belneren.Web.Business.Business.Userid = "superuser" Then
                mainPids = iXmlProvider.SelectRecords("approcess", "", "porder asc")
            Else
                Dim mydb As BaseDataProvider = DbSelector.GetDbClass()
                Dim mydatareader As IDataReader
                Try
                    Dim sqlstring As String = "Select distinct apuserright.pgid  from apuserright "
                    ' Single quotes in the user id are doubled so the value stays inside the SQL
                    ' literal.
                    sqlstring = sqlstring + " where checking='1' and  userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "'"
                    mydatareader = mydb.GetDataReader(sqlstring)
                    Dim str_pgids As String
                    ' str_pgids starts as Nothing, which VB treats as equal to "", so the first
                    ' row takes the first branch. Pgids P1 and P2 give " pgid='P1' OR pgid='P2' ".
                    While mydatareader.Read
                        If str_pgids = "" Then
                            str_pgids = " pgid='" + mydatareader("pgid") + "' "
                        Else
                            str_pgids += "OR pgid='" + mydatareader("pgid") + "' "
                        End If
                    End While
                    ' A user with no granted rows leaves Pids unassigned (Nothing). Nothing <> ""
                    ' is False below, so mainPids stays Nothing and only the header and footer are
                    ' drawn.
                    If str_pgids <> "" Then
                        SubmenuPid = iXmlProvider.SelectRecords("apmodel", str_pgids)
                        Pids = ""
                        Dim SubModel As DataRow
                        ' Builds the same OR pattern over pid. A pid shared by several apmodel
                        ' rows appears in the filter more than once.
                        For Each SubModel In SubmenuPid
                            If Pids = "" Then
                                Pids = " pid='" + SubModel("pid") + "' "
                            Else
                                Pids += "OR pid='" + SubModel("pid") + "' "
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' The exception is rethrown after Pids is cleared, so the page fails. The
                    ' Finally block still closes the reader and disposes the provider.
                    Pids = ""
                    Throw
                Finally
                    ' The reader is Nothing when GetDataReader threw before assigning it.
                    If Not (mydatareader Is Nothing) Then
                        mydatareader.Close()
                    End If
                    mydb.Dispose()
                End Try
                If Pids <> "" Then
                    mainPids = iXmlProvider.SelectRecords("approcess", Pids, "porder asc")
                End If
            End If
            Dim PidRow As DataRow
            ' Starts at 1 and rises by one per menu item rendered. It is used by the item cap
            ' further down.
            Dim unregistedNum As Integer = 1
            Dim licenseMessage As Integer = 0
            ' The header is a nested table of four image cells, 13 px high and 14, auto, 15 and 11
            ' px wide. The item and footer rows repeat these edge widths so the columns line up.
            Dim rowpgid As New TableRow
            Dim cellpgid As New TableCell
            Dim MainLeft As New Table
            MainLeft.CellPadding = 0
            MainLeft.CellSpacing = 0
            Dim rowpgid1 As New TableRow
            Dim l As New TableCell
            l.Attributes.Add("background", "../common/images/menu_topleft.gif")
            l.Attributes.Add("id", "menu_topleft")
            l.Width = Unit.Pixel(14)
            l.Height = Unit.Pixel(13)
            rowpgid1.Cells.Add(l)
            Dim m As New TableCell
            m.Height = Unit.Pixel(13)
            m.Attributes.Add("id", "menu_topcenter")
            m.Attributes.Add("background", "../common/images/menu_topcenter.gif")
            rowpgid1.Cells.Add(m)
            Dim m2 As New TableCell
            m2.Height = Unit.Pixel(13)
            m2.Width = Unit.Pixel(15)
            m2.Attributes.Add("background", "../common/images/menu_topcenter.gif")
            m2.Attributes.Add("id", "menu_topcenter2")
            rowpgid1.Cells.Add(m2)
            Dim r As New TableCell
            r.Attributes.Add("background", "../common/images/menu_topright.gif")
            r.Width = Unit.Pixel(11)
            r.Height = Unit.Pixel(13)
            rowpgid1.Cells.Add(r)
            MainLeft.Rows.Add(rowpgid1)

            cellpgid.Controls.Add(MainLeft)
            rowpgid.Cells.Add(cellpgid)
            tbmainmenu.Rows.Add(rowpgid)
            ' With mainPids Nothing, the loop is skipped and only the header and footer are drawn.
            If Not (mainPids Is Nothing) Then
                For Each PidRow In mainPids
                    Dim rowpgid2 As New TableRow
                    Dim cellpgid2 As New TableCell
                    cellpgid2.Attributes.Add("background", "../common/images/menu_midcenter.gif")
                    Dim MainLeft2 As New Table
                    MainLeft2.CellPadding = 0
                    MainLeft2.CellSpacing = 0
                    MainLeft2.Attributes.Add("width", "100%")
                    MainLeft2.CssClass = "outMenu"
                    MainLeft2.Height = Unit.Pixel(24)
                    MainLeft2.Attributes.Add("id", "tbmenu")
                    ' On mouse enter, the item's table and its four cells switch to their
                    ' highlighted classes, and the row's pid goes to showtable as a single-quoted
                    ' script argument.
                    MainLeft2.Attributes.Add("onmouseenter", "this.className='enterMenu';this.rows(0).cells(0).className='backmenuCell';" & _
                        "this.rows(0).cells(1).className='enterMenu';this.rows(0).cells(2).className='menuWhiteArrow';this.rows(0).cells(3)." & _
                        "className='menubackrightCell';showtable(this,'" & PidRow("pid") & "')")

                    ' The item row has four cells: a 14 px left edge, the name, a 15 px arrow and
                    ' an 11 px right edge, all 24 px high, matching the header's cell widths.
                    Dim rowpgid3 As New TableRow
                    Dim r1c1 As New TableCell
                    r1c1.Width = Unit.Pixel(14)
                    r1c1.Height = Unit.Pixel(24)
                    r1c1.CssClass = "menuCell"
                    rowpgid3.Cells.Add(r1c1)
                    Dim r1c2 As New TableCell
                    ' The name is set as cell Text, which is rendered as markup, padded with
                    ' non-breaking spaces on both sides.
                    r1c2.Text = "&nbsp;" + PidRow("name") + "&nbsp;"
                    r1c2.HorizontalAlign = HorizontalAlign.Center
                    r1c2.Wrap = False

                    r1c2.Attributes.Add("id", "menu_center")
                    rowpgid3.Cells.Add(r1c2)
                    Dim r1c3 As New TableCell
                    r1c3.Width = Unit.Pixel(15)
                    r1c3.CssClass = "menuArrow"
                    rowpgid3.Cells.Add(r1c3)

                    Dim r1c4 As New TableCell
                    r1c4.Width = Unit.Pixel(11)
                    r1c4.Height = Unit.Pixel(24)
                    r1c4.CssClass = "menurightCell"
                    rowpgid3.Cells.Add(r1c4)

                    MainLeft2.Rows.Add(rowpgid3)

                    cellpgid2.Controls.Add(MainLeft2)
                    cellpgid2.Height = Unit.Pixel(24)
                    rowpgid2.Cells.Add(cellpgid2)
                    tbmainmenu.Rows.Add(rowpgid2)
                    unregistedNum = unregistedNum + 1
                    ' The counter reaches 3 after the second item. When
                    ' Application("RegisterVersion") equals that exact literal, the loop stops
                    ' there, so at most two items are drawn. Otherwise every row is drawn.
                    If (unregistedNum = 3) And (Application("RegisterVersion") = "No,sir") Then
                        Exit For
                    End If
                Next
            End If
            ' The footer is a three-cell image strip, 7 px high and 14, auto and 11 px wide,
            ' closing the menu frame.
            Dim rowpgid4 As New TableRow
            Dim cellpgid4 As New TableCell

            Dim MainLeft4 As New Table
            MainLeft4.CellPadding = 0
            MainLeft4.CellSpacing = 0

            Dim rowpgid42 As New TableRow
            Dim l4 As New TableCell
            l4.Attributes.Add("background", "../common/images/menu_07.gif")
            l4.Width = Unit.Pixel(14)
            l4.Height = Unit.Pixel(7)
            rowpgid42.Cells.Add(l4)
            Dim m4 As New TableCell
            m4.Height = Unit.Pixel(7)
            m4.Attributes.Add("id", "menu_bottcenter")
            m4.Attributes.Add("background", "../common/images/menu_bottomcenter.gif")
            rowpgid42.Cells.Add(m4)
            Dim r4 As New TableCell
            r4.Attributes.Add("background", "../common/images/menu_09.gif")
            r4.Width = Unit.Pixel(11)
            r4.Height = Unit.Pixel(7)
            rowpgid42.Cells.Add(r4)
            MainLeft4.Rows.Add(rowpgid42)

            cellpgid4.Controls.Add(MainLeft4)
            rowpgid4.Cells.Add(cellpgid4)
            tbmainmenu.Rows.Add(rowpgid4)

        End If
    End Sub
End Class
