Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
''' <summary>
''' Lets a user pick a process and page, list the page's displayed fields, and set a tip text on the
''' fields they check.
''' </summary>
Public Class HelpFieldTitle
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim rule As String
            ' Every process except GEN is offered.
            rule = "pid<>'GEN'"
            pid.DataBind(iXmlProvider.GetDataView("approcess", rule, "porder asc"), True, iItemType.ItemIsString)
            ' With a pgid in the query string, the page derives its process, fills and selects
            ' both dropdowns, and runs the query at once, so the grid is filled on first load.
            If Not String.IsNullOrEmpty(Request.QueryString("pgid")) Then
                pid.iValue = ModularService.GetPid(Request.QueryString("pgid"))
                rule = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", rule, "porder asc"), True, iItemType.ItemIsString)
                pgid.iValue = Request.QueryString("pgid")
                QueryBtn_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim rule As String
        ' Changing the process refills the page list with that process's pages.
        rule = "pid='" & pid.iValue & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", rule, "porder asc"), True, iItemType.ItemIsString)
    End Sub

    Private Sub QueryBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QueryBtn.Click
        Dim pt As String = ModularService.GetPageType(pgid.iValue)
        Dim tmp As String = ""
        Dim rule As String = "pgid='" & pgid.iValue & "'"
        ' The page type picks which form groups count. 19 takes 'g'; 14 and 01 take 'f'; 17, 20
        ' and 12 take 'f' or 'bg'; 11 and 09 take 'f' or 'bf'. 03, 04, 05, 08, 15 and any other
        ' type add no restriction, so every group of the page matches.
        If pt = "19" Then
            rule = rule & " and formtype='g'"
        ElseIf pt = "14" Or pt = "01" Then
            rule = rule & " and formtype='f'"
        ElseIf pt = "17" Or pt = "20" Or pt = "12" Then
            rule = rule & " and (formtype='f' or formtype='bg')"
        ElseIf pt = "11" Or pt = "09" Then
            rule = rule & " and (formtype='f' or formtype='bf')"
        ElseIf pt = "03" Then
        ElseIf pt = "04" Or pt = "05" Or pt = "08" Or pt = "15" Then
        End If
        Dim dr As DataRow
        Dim dataset As DataRow() = iXmlProvider.SelectRecords("apmodelg", rule)
        ' Matching group ids are joined with "or", e.g. gids G1 and G2 give " gid='G1' or
        ' gid='G2'".
        For Each dr In dataset
            If tmp <> "" Then
                tmp += " or gid='" & dr("gid") & "'"
            Else
                tmp += " gid='" & dr("gid") & "'"
            End If
        Next
        dataset = Nothing
        ' With no matching groups the gid condition is dropped, and every displayed field of the
        ' page is listed.
        If tmp <> "" Then
            tmp = "pgid='" & pgid.iValue & "' and (" & tmp & ")  and isdisplay='1'"
        Else
            tmp = "pgid='" & pgid.iValue & "'  and isdisplay='1'"
        End If
        Dim dv As DataView

        ' Types 05, 08 and 15 read their fields from apfieldquery without the group filter; for
        ' example "08" plus "," is found in the list.
        If "05,08,15,".IndexOf(pt & ",") > -1 Then
            dv = iXmlProvider.GetDataView("apfieldquery", "pgid='" & pgid.iValue & "'  and isdisplay='1'", "gid desc,porder asc")
        Else
            dv = iXmlProvider.GetDataView("apfield", tmp, "gid desc,porder asc")
        End If
        GridView1.DataSource = dv
        GridView1.DataBind()
    End Sub

    Private Sub SaveBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        Dim rs As String = ""
        Dim row As GridViewRow
        ' Only checked rows are handled. Cell 2 holds the field id and cell 3 the group id, and
        ' together they form the key used to find the record.
        For Each row In GridView1.Rows
            Dim ck As CheckBox = CType(row.FindControl("ck"), CheckBox)
            If ck.Checked Then
                Dim TextBox1 As TextBox = CType(row.FindControl("ft"), TextBox)
                Dim ff As String = row.Cells(2).Text
                Dim gid As String = row.Cells(3).Text
                rs = rs & ff & ":" & gid & ":" & TextBox1.Text & vbCrLf
                Dim pk() As Object = {ff, gid}
                Dim pt As String = ModularService.GetPageType(pgid.iValue)
                Dim dr As DataRow
                ' The same table chosen in QueryBtn_Click for this page type is looked up here.
                If "05,08,15,".IndexOf(pt & ",") > -1 Then
                    dr = iXmlProvider.SelectSingleRecord("apfieldquery", pk)
                Else
                    dr = iXmlProvider.SelectSingleRecord("apfield", pk)
                End If

                ' The tip is written to the fieldtip column of the matching in-memory row.
                dr("fieldtip") = TextBox1.Text
            End If
        Next
        ' rs only collects the checked rows, so "ok" appears just when at least one row was
        ' checked.
        If String.IsNullOrEmpty(rs) = False Then
            iMessage.MsgBox(Me, "ok")
        End If
    End Sub
End Class
