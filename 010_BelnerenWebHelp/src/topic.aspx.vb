Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports Belneren.Web.Data
Imports Belneren.Web.UI.WebControls
Public Class topic : Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "


    Protected WithEvents MenuTable As Belneren.Web.UI.WebControls.iTable

    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim programRows As DataRow()
        Dim dr, drs As DataRow

        Dim td As iTableCell
        Dim tr As iTableRow

        ' Every process except pid DEMO becomes one menu group, in porder order.
        Dim approcess As DataRow() = iXdb.SelectRecords("approcess", "pid<>'DEMO'", "porder asc")


        ' Each menu row pairs a zero-width first cell with a content cell. The two fixed entries
        ' come first and open the main overview pages system and userhelp through OpenMainChild.
        tr = New iTableRow
        td = New iTableCell
        td.Width = Unit.Pixel(0)
        tr.Cells.Add(td)
        td = New iTableCell
        tr.Cells.Add(td)
        td.Attributes("onclick") = "javascript:OpenMainChild('main','system');"
        td.VerticalAlign = VerticalAlign.Middle
        td.Text = "&nbsp;&nbsp;&nbsp;<img src='help_img/file.gif'  style='cursor:hand' >"
        td.Text += "<a href='javascript:'>&nbsp;系统概述</a>"
        MenuTable.Rows.Add(tr)

        tr = New iTableRow
        td = New iTableCell
        td.Width = Unit.Pixel(0)
        tr.Cells.Add(td)
        td = New iTableCell
        tr.Cells.Add(td)
        td.Attributes("onclick") = "javascript:OpenMainChild('main','userhelp');"
        td.VerticalAlign = VerticalAlign.Middle
        td.Text = "&nbsp;&nbsp;&nbsp;<img src='help_img/file.gif'  style='cursor:hand' >"
        td.Text += "<a href='javascript:'>&nbsp;如何使用</a>"
        MenuTable.Rows.Add(tr)

        For Each dr In approcess
            tr = New iTableRow
            td = New iTableCell
            td.Width = Unit.Pixel(0)
            tr.Cells.Add(td)
            td = New iTableCell
            tr.Cells.Add(td)
            ' Ids and script arguments use the lowercased pid. For example, pid "AB" gives cell
            ' approcess_ab, image img_approcess_ab and OpenMain('ab','ab').
            td.ID = "approcess_" + LCase(dr("pid"))
            td.Attributes("onclick") = "javascript:OpenMain('" & LCase(dr("pid")) & "','" & LCase(dr("pid")) & "');"
            ' The row is added before its cell text is set; the cell is the same object, so the
            ' text set afterwards still renders.
            MenuTable.Rows.Add(tr)
            td.VerticalAlign = VerticalAlign.Middle
            td.Text = "<img src='help_img/BigNode1.gif' id=img_" & LCase(td.ID) & " style='cursor:hand' >"
            td.Text += "<a href='javascript:'>" + dr("name") + "</a>"


            ' A second row follows each process header and holds a nested table of that process's
            ' programs.
            tr = New iTableRow
            td = New iTableCell
            td.Width = Unit.Pixel(0)
            tr.Cells.Add(td)
            td = New iTableCell
            tr.Cells.Add(td)
            Dim programTable As New iTable
            ' Programs are selected by the lowercased pid with quotes doubled, ordered by porder.
            ' An empty result leaves the nested table without rows.
            programRows = iXdb.SelectRecords("apmodel", "pid='" & Replace(LCase(dr("pid")), "'", "''") & "'", "porder asc")
            For Each drs In programRows
                Dim tr2 As New iTableRow
                Dim td2 As New iTableCell
                ' Two 5-pixel cells indent each program under its process.
                td2.Width = Unit.Pixel(5)
                tr2.Cells.Add(td2)
                td2 = New iTableCell()
                td2.Width = Unit.Pixel(5)
                tr2.Cells.Add(td2)
                td2 = New iTableCell
                tr2.Cells.Add(td2)
                ' Ids combine pid and pgid, for example apmodel_ab_x01, and the click passes both
                ' values to OpenMainChild.
                td2.ID = "apmodel_" + LCase(dr("pid")) + "_" + LCase(drs("pgid"))
                td2.Attributes("onclick") = "javascript:OpenMainChild('" & LCase(dr("pid")) & "','" & LCase(drs("pgid")) & "');"
                td2.VerticalAlign = VerticalAlign.Middle
                td2.Text = "<img src='help_img/file.gif' id=img_" & LCase(td2.ID) & " style='cursor:hand' >"
                ' The program name is lowercased for display, unlike the process name in the
                ' header row.
                td2.Text += "<a href='javascript:'>&nbsp;&nbsp;" + LCase(drs("name")) + "</a>"
                programTable.Rows.Add(tr2)
            Next

            ' The ids TB_{pid} and TR_{pid} tie this group to its header approcess_{pid} through
            ' the shared pid.
            programTable.ID = "TB_" + LCase(dr("pid"))
            td.Controls.Add(programTable)
            tr.ID = "TR_" + LCase(dr("pid"))
            ' The program row starts hidden, so only the process headers show when the page loads.
            tr.Attributes("style") = "display:none"
            MenuTable.Rows.Add(tr)
        Next
        '将用户代码放入下面以初始化页
    End Sub

End Class
