Imports System.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports System.Data
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls.iHtmlEditor
''' <summary>
''' Lists the fields of one group as checkable grid rows and returns the checked field ids to the
''' opener through the client-side closeDialog function.
''' </summary>
Public Class SelectChangeByFields
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by the constructor, QueryAction and Page_Unload; each request gets a new page
    ''' instance, so the table is rebuilt and refilled on every request rather than kept across
    ''' postbacks.
    ''' </summary>
    Private dt As New DataTable
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The query string is read only on first load and copied into controls, so later postbacks
        ' keep the values from the controls' own state.
        If IsPostBack = False Then
            changeByStr.iValue = Request.QueryString.Item("changeByStr")
            gid.iValue = Request.QueryString.Item("gid")
            pagetype.iValue = Request.QueryString.Item("fieldtype")
            DataGrid1.Attributes.Item("bordercolor") = "#666666"
            QueryAction()
        End If
    End Sub

    ''' <summary>
    ''' The primary key spans all three columns, so Rows.Add throws only when a row repeats the same
    ''' fid, fname and selected values together.
    ''' </summary>
    Sub New()
        Dim fid As New DataColumn("fid", System.Type.GetType("System.String"))
        Dim fnm As New DataColumn("fname", System.Type.GetType("System.String"))
        Dim selected As New DataColumn("selected", System.Type.GetType("System.String"))
        dt.Columns.Add(fid)
        dt.Columns.Add(fnm)
        dt.Columns.Add(selected)
        Dim pk(2) As DataColumn
        pk(0) = fid
        pk(1) = fnm
        pk(2) = selected
        dt.PrimaryKey = pk
    End Sub
    ''' <summary>
    ''' Marks a row selected when its fid appears in the comma list; for changeByStr "a,b" and fid
    ''' "b", the loop first writes "0" for "a", then overwrites it with "1" for "b" and exits.
    ''' </summary>
    Private Sub QueryAction()
        dt.Clear()
        Dim str As String = changeByStr.iValue
        Dim strs() As String = str.Split(","c)
        Dim pt As String
        If pagetype.iValue = "q" Then
            pt = "apfieldquery"
        Else
            pt = "apfield"
        End If
        ' Doubling single quotes keeps gid inside the filter's quoted literal; rows come back
        ' ordered by porder.
        Dim dv As DataView = iXmlProvider.GetDataView(pt, "gid='" & Replace(gid.iValue, "'", "''") & "'", "porder asc")

        For Each dr As DataRowView In dv
            Dim drow As DataRow = dt.NewRow
            drow.Item("fid") = dr.Item("fid")
            drow.Item("fname") = dr.Item("fname")
            ' An empty list would still split into one empty element, so this branch marks every
            ' row "0" directly.
            If changeByStr.iValue <> "" Then
                For Each f As String In strs
                    If dr.Item("fid") = f Then
                        drow.Item("selected") = "1"
                        Exit For
                    Else
                        drow.Item("selected") = "0"
                    End If
                Next
            Else
                drow.Item("selected") = "0"
            End If
            dt.Rows.Add(drow)
        Next
        dv = Nothing
        ' With no matching rows the grid is not bound at all.
        If dt.Rows.Count > 0 Then
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
        End If
    End Sub
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        dt.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim str, sc As String
        ' Each row needs an iCheckBox named "selected" in its first cell; checked ids are joined
        ' with a trailing comma, so "x" and "y" give "x,y,", and none checked gives
        ' closeDialog('').
        For Each item As DataGridItem In DataGrid1.Items
            Dim selected As iCheckBox = CType(item.Cells(0).FindControl("selected"), iCheckBox)
            If selected.Checked Then
                str &= item.Cells(1).Text & ","
            End If
        Next
        sc &= "<script language=javascript>" & vbCrLf
        sc &= "  closeDialog('" & str & "');" & vbCrLf
        sc &= "</script>" & vbCrLf
        Page.ClientScript.RegisterStartupScript(Me.GetType, "script", sc)
    End Sub

End Class
