Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess


Partial Public Class SetRequestQueryString
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page method callable from client script that returns the apfield rows whose gid equals
    ''' DataSchema; single quotes are doubled so the value stays inside the quoted literal of the
    ''' filter.
    ''' </summary>
    <System.Web.Script.Services.ScriptMethod()> _
    <System.Web.Services.WebMethod()> _
    Public Shared Function getFields(ByVal DataSchema As String) As DataRow()
        Return iXmlProvider.SelectRecords("apfield", "gid='" & Replace(DataSchema, "'", "''") & "'")
    End Function

    ''' <summary>
    ''' Per-request table that QueryAction fills and DataGrid1 binds to; Page_Unload disposes it.
    ''' </summary>
    Dim dt As New DataTable("qq")
    ''' <summary>
    ''' Builds six string columns on dt and makes ParentGid, Gid and BodyKey a composite primary
    ''' key, so adding a second row with the same three values makes dt.Rows.Add throw a constraint
    ''' exception.
    ''' </summary>
    Sub New()
        Dim dcParentgid, dcGid, dcBodykey As DataColumn
        dcParentgid = New DataColumn("ParentGid", System.Type.GetType("System.String"))
        dcGid = New DataColumn("Gid", System.Type.GetType("System.String"))
        dcBodykey = New DataColumn("BodyKey", System.Type.GetType("System.String"))
        dt.Columns.Add(dcParentgid)
        dt.Columns.Add(dcGid)
        dt.Columns.Add(New DataColumn("ParentKey", System.Type.GetType("System.String")))
        dt.Columns.Add(dcBodykey)
        dt.Columns.Add(New DataColumn("Status", System.Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("IsQuery", System.Type.GetType("System.String")))
        ' Declaring pk(2) gives three elements, indexes 0 to 2, one for each key column.
        Dim pk(2) As DataColumn
        pk(0) = dcParentgid
        pk(1) = dcGid
        pk(2) = dcBodykey
        dt.PrimaryKey = pk
    End Sub

    ''' <summary>
    ''' All setup runs only on the first request; later postbacks rely on ViewState and the grid's
    ''' own state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DataGrid1.Attributes("bordercolor") = "#666666"
        If Not IsPostBack Then
            Dim allgid As String = ""
            Dim drs As DataRow = Nothing
            ' Joins the child gids of pgid into a list of quoted values, e.g. children a and b
            ' give 'a','b'; this is emitted as the client-side array allgid, and no children gives
            ' an empty array.
            For Each drs In ModularService.GetApChildren(Request.QueryString("pgid"))
                If allgid = "" Then
                    allgid += "'" + drs("gid") + "'"
                Else
                    allgid += ",'" + drs("gid") + "'"
                End If
            Next
            Me.Page.ClientScript.RegisterArrayDeclaration("allgid", allgid)
            ' The query string values are copied into ViewState so they survive postbacks; outside
            ' gen01model mode ParentGid and BodyGid are then blanked.
            Me.ViewState("PGid") = Request.QueryString("pgid")
            Me.ViewState("ParentGid") = Request.QueryString("ParentGid")
            Me.ViewState("BodyGid") = Request.QueryString("BodyGid")
            ' In gen01model mode the page pair is fixed by the query string, so the parent page
            ' and body page columns (1 and 2) are hidden and the grid is narrowed.
            If Request.QueryString("gid") = "gen01model" Then
                DataGrid1.Width = New Unit(300)
                DataGrid1.Columns(1).Visible = False
                DataGrid1.Columns(2).Visible = False
            Else
                Me.ViewState("ParentGid") = ""
                Me.ViewState("BodyGid") = ""
            End If
            DataGrid1.Columns(1).HeaderText = iMessage.GetString("GEN01MODELG_ParentPage")
            DataGrid1.Columns(2).HeaderText = iMessage.GetString("GEN01Model_bodyPage")
            DataGrid1.Columns(3).HeaderText = iMessage.GetString("GEN01Model_parentKey")
            DataGrid1.Columns(4).HeaderText = iMessage.GetString("GEN01Model_bodykey")
            ' The grid is bound here, and DataGrid1_ItemDataBound then runs once for each row.
            QueryAction()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds dt from apkey records and binds it sorted by Gid. In gen01model mode it takes only
    ''' the records that match the ViewState page pair; otherwise it takes, for each child of pgid,
    ''' the apkey records whose parentgid is that child. Every copied row is marked Status "qry".
    ''' </summary>
    Private Sub QueryAction()
        ' Clear removes the rows but keeps the columns and primary key that the constructor set
        ' up.
        dt.Clear()
        Dim dv As DataView
        Dim drs() As DataRow
        Dim dr, newdr As DataRow
        Dim s As String
        If Request.QueryString("gid") = "gen01model" Then
            s = "parentgid='" & Replace(CStr(Me.ViewState("ParentGid")), "'", "''") & "' and gid='" + Replace(CStr(Me.ViewState("BodyGid")), "'", "''") + "'"
            drs = iXmlProvider.SelectRecords("apkey", s)
            For Each dr In drs
                newdr = dt.NewRow
                newdr("ParentGid") = dr("ParentGid")
                newdr("Gid") = dr("Gid")
                newdr("ParentKey") = dr("ParentKey")
                newdr("BodyKey") = dr("BodyKey")
                newdr("Status") = "qry"
                newdr("IsQuery") = dr("IsQuery")
                dt.Rows.Add(newdr)
            Next
            drs = Nothing
        Else
            Dim pars() As DataRow
            Dim par As DataRow = Nothing
            For Each par In ModularService.GetApChildren(Request.QueryString("pgid"))
                s = "parentgid='" & par("gid") & "'"
                pars = iXmlProvider.SelectRecords("apkey", s)
                For Each dr In pars
                    newdr = dt.NewRow
                    newdr("ParentGid") = dr("ParentGid")
                    newdr("Gid") = dr("Gid")
                    newdr("ParentKey") = dr("ParentKey")
                    newdr("BodyKey") = dr("BodyKey")
                    newdr("Status") = "qry"
                    newdr("IsQuery") = dr("IsQuery")
                    dt.Rows.Add(newdr)
                Next
                pars = Nothing
            Next
        End If
        ' Sorting the DefaultView orders the grid by Gid without reordering the rows of dt itself.
        dv = dt.DefaultView
        dv.Sort = "Gid"
        DataGrid1.DataSource = dv
        DataGrid1.DataBind()
    End Sub

    Public Sub Msgbox(ByVal inmsg As String)
        iMessage.MsgBox(Me, inmsg)
    End Sub

    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Releases dt at the end of each request, after rendering has used it.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Acts only on data rows, skipping the header and footer. For each row it copies the bound
    ''' values into iValue attributes on the cells and fills the two page dropdowns and the two key
    ''' dropdowns.
    ''' </summary>
    Private Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        Dim dgi As DataGridItem = e.Item
        If dgi.ItemType = ListItemType.AlternatingItem Or _
           dgi.ItemType = ListItemType.Item Then
            ' n is the cell index. In gen01model mode only cells 3 and 4 (the keys) get iValue,
            ' because cells 1 and 2 are hidden; otherwise cells 1 to 4 carry ParentGid, Gid,
            ' ParentKey and BodyKey.
            Dim n As Integer = 0
            If Request.QueryString("gid") = "gen01model" Then
                For Each dgc As TableCell In dgi.Cells
                    If n = 3 Then
                        dgc.Attributes.Add("iValue", dgi.DataItem("ParentKey"))
                    ElseIf n = 4 Then
                        dgc.Attributes.Add("iValue", dgi.DataItem("BodyKey"))
                    End If
                    n += 1
                Next
            Else
                For Each dgc As TableCell In dgi.Cells
                    If n = 1 Then
                        dgc.Attributes.Add("iValue", dgi.DataItem("ParentGid"))
                    ElseIf n = 2 Then
                        dgc.Attributes.Add("iValue", dgi.DataItem("Gid"))
                    ElseIf n = 3 Then
                        dgc.Attributes.Add("iValue", dgi.DataItem("ParentKey"))
                    ElseIf n = 4 Then
                        dgc.Attributes.Add("iValue", dgi.DataItem("BodyKey"))
                    End If
                    n += 1
                Next
            End If

            ' Each page list gets a blank first item and then one item per child of pgid, using
            ' the gid as both value and text; each list receives its own ListItem objects.
            Dim bc3, bc As iDropDownList
            bc = dgi.FindControl("BodyGid")
            bc3 = dgi.FindControl("ParentGid2")
            bc3.Items.Add(New ListItem)
            bc.Items.Add(New ListItem)
            Dim dr As DataRow = Nothing
            For Each dr In ModularService.GetApChildren(Request.QueryString("pgid"))
                Dim item As New ListItem
                item.Value = dr("gid")
                item.Text = dr("gid")
                bc3.Items.Add(item)
                item = New ListItem
                item.Value = dr("gid")
                item.Text = dr("gid")
                bc.Items.Add(item)
            Next

            ' Any exception from assigning iValue is swallowed, so the row still renders with its
            ' list unselected.
            Try
                bc3.iValue = e.Item.DataItem("ParentGid")
            Catch exp As Exception
            End Try
            Try
                bc.iValue = e.Item.DataItem("Gid")
            Catch exp As Exception
            End Try

            ' The key lists are filled from the apfield records of the row's ParentGid and Gid,
            ' each item valued by fid and labelled fid(fname), e.g. fid code with fname Code gives
            ' "code(Code)". Any failure, including a missing control, ends that block silently and
            ' may leave the list partly filled.
            Dim ac As iDropDownList = dgi.FindControl("ParentKey")
            Dim bc2 As iDropDownList = dgi.FindControl("BodyKey")
            Try
                ac.Items.Add(New ListItem)
                For Each r As DataRowView In iXmlProvider.GetDataView("apfield", "gid='" + dgi.DataItem("ParentGid") + "'")
                    Dim item As New ListItem
                    item.Value = r("fid")
                    item.Text = r("fid") + "(" + r("fname") + ")"
                    ac.Items.Add(item)
                Next
                ac.iValue = e.Item.DataItem("ParentKey")
            Catch exp As Exception
            End Try
            Try
                bc2.Items.Add(New ListItem)
                For Each r As DataRowView In iXmlProvider.GetDataView("apfield", "gid='" + dgi.DataItem("Gid") + "'")
                    Dim item As New ListItem
                    item.Value = r("fid")
                    item.Text = r("fid") + "(" + r("fname") + ")"
                    bc2.Items.Add(item)
                Next
                bc2.iValue = e.Item.DataItem("BodyKey")
            Catch exp As Exception
            End Try
        End If
    End Sub
End Class
