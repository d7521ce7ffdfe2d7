' Renders the submenu for the "pid" request value as rows of MenuGrid, drawing the apmodel rows
' with that pid in porder order. For users other than the superuser, those rows are narrowed to
' the pgids granted with checking='1' in apuserright. Each entry is a nested table whose onclick
' calls the client-side loadpg with a page handle from ModularService.GetPgHandle(codept), the
' pgid and the escaped name.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Belneren.Web
Imports System.Web
Imports System.Data
Imports Belneren.Web.DataAccess
Public Class submenu
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
    Protected WithEvents MenuGrid As System.Web.UI.WebControls.Table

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
            ' Quotes are doubled because Cpid is placed inside a single-quoted filter literal.
            Dim Cpid As String = Replace(Request("pid"), "'", "''")
            Dim Pids As DataRow()
            Dim strpgids As String
            Dim sqlstring As String
            If Belneren.Web.Business.Business.Userid = "superuser" Then
                Pids = iXmlProvider.SelectRecords("apmodel", "pid='" & Cpid & "'", "porder ASC")
            Else

                Dim str_pids As String = Nothing
                Try
                    ' The pgids of this pid's apmodel rows are joined into an IN list. P1 and P2
                    ' give "'P1' ,'P2'", which limits the rights query to entries under this pid.
                    Pids = iXmlProvider.SelectRecords("apmodel", "pid='" & Cpid & "'", "porder ASC")
                    Dim SubmenuPid As DataRow
                    For Each SubmenuPid In Pids

                        If strpgids = "" Then
                            strpgids = "'" + SubmenuPid("pgid") + "' "
                        Else
                            strpgids += ",'" + SubmenuPid("pgid") + "'"
                        End If
                    Next
                    ' Any exception in this Try block, including database errors, is caught, and
                    ' str_pids is set to Nothing. The user then sees no submenu entries rather
                    ' than an error page.
                    Dim mydb1 As BaseDataProvider = DbSelector.GetDbClass()
                    Dim mydatareader1 As IDataReader
                    sqlstring = "Select distinct apuserright.pgid  from apuserright "
                    ' The user id has its quotes doubled for the SQL literal, as in the main menu.
                    sqlstring = sqlstring + "  where pgid in (" & strpgids & ") and checking='1' and  userid='" & Replace(Belneren.Web.Business.Business.Userid, "'", "''") & "'"
                    mydatareader1 = mydb1.GetDataReader(sqlstring)
                    While mydatareader1.Read
                        ' str_pids starts as Nothing, which compares equal to "", so granted pgids
                        ' P1 and P2 give "pgid='P1' OR pgid='P2' ".
                        If str_pids = "" Then
                            str_pids = "pgid='" + mydatareader1("pgid") + "' "
                        Else
                            str_pids += "OR pgid='" + mydatareader1("pgid") + "' "
                        End If
                    End While
                    mydatareader1.Close()
                    mydb1.Dispose()
                Catch ex As Exception
                    str_pids = Nothing
                End Try
                ' When no rights were found, or an error occurred, Pids is cleared and MenuGrid
                ' stays empty.
                If str_pids Is Nothing OrElse str_pids = "" Then
                    Pids = Nothing
                Else
                    Pids = iXmlProvider.SelectRecords("apmodel", str_pids, "porder ASC")
                End If

            End If
            Dim i As Integer = 0
            If Not (Pids Is Nothing) Then
                Dim PidRow As DataRow
                For Each PidRow In Pids
                    Dim rowpgid As New TableRow
                    Dim cellpgid As New TableCell
                    Dim MainLeft As New Table
                    Dim rowpgid1 As New TableRow
                    Dim r1c1 As New TableCell
                    ' Each entry is three cells, 24 px high: an 8 px left edge, the non-wrapping
                    ' name and a 7 px right edge.
                    r1c1.CssClass = "submenuleftCell"
                    r1c1.Width = Unit.Pixel(8)
                    r1c1.Height = Unit.Pixel(24)
                    rowpgid1.Cells.Add(r1c1)
                    Dim r1c2 As New TableCell
                    r1c2.Height = Unit.Pixel(24)
                    r1c2.Wrap = False
                    r1c2.CssClass = "outsubMenu"
                    r1c2.Text = PidRow("name")
                    rowpgid1.Cells.Add(r1c2)
                    Dim r1c3 As New TableCell
                    r1c3.CssClass = "submenurightCell"
                    r1c3.Width = Unit.Pixel(7)
                    r1c3.Height = Unit.Pixel(24)
                    rowpgid1.Cells.Add(r1c3)

                    MainLeft.CellPadding = 0
                    MainLeft.CellSpacing = 0

                    MainLeft.Attributes.Add("width", "100%")
                    MainLeft.Height = Unit.Pixel(22)
                    Dim operator1 As String
                    ' Backslashes in the name are doubled before quotes are escaped. Reversing the
                    ' order would turn the added \' into \\' and end the script string early.
                    ' Example: a'b\c becomes a\'b\\c.
                    operator1 = "javascript:loadpg('../common/" & ModularService.GetPgHandle(PidRow("codept"))
                    operator1 += "','" + PidRow("pgid") + "','" + Replace(Replace(PidRow("name"), "\", "\\"), "'", "\'") + "')"
                    MainLeft.Attributes.Add("onclick", operator1)
                    ' Mouse over gives all three cells the entersubMenu class. Mouse out restores
                    ' the classes set when the cells were created, so the two sets of names must
                    ' be kept in step.
                    MainLeft.Attributes.Add("onmouseover", "this.rows(0).cells(0).className='entersubMenu';this.rows(0).cells(1).className='entersubMenu';this.rows(0).cells(2).className='entersubMenu'")
                    MainLeft.Attributes.Add("onmouseout", "this.rows(0).cells(0).className='submenuleftCell';this.rows(0).cells(1).className='outsubMenu';this.rows(0).cells(2).className='submenurightCell';")

                    MainLeft.Rows.Add(rowpgid1)
                    cellpgid.Controls.Add(MainLeft)
                    rowpgid.Cells.Add(cellpgid)
                    MenuGrid.Rows.Add(rowpgid)
                    i = i + 1
                Next
            End If
        End If
    End Sub

End Class
