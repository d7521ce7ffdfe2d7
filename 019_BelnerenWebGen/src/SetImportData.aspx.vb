' Builds a field-mapping screen for data imports. Cascading lists pick a process, a module and a
' source form, and a separate list picks a target form. The first grid lists the target form's
' fields, each with a dropdown of the source form's fields. The second grid lists the source
' form's query fields, each with a dropdown of fields from the form named by the DataSchema
' query-string value. Pasted XML, kept in view state, can prefill the lists and the dropdowns, but
' saved mappings apply only if GetXml ran earlier in the same request.
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports System.IO
Imports System.Web.UI.WebControls
Partial Public Class SetImportData
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Kept in view state, so the pasted XML survives postbacks while every other field is rebuilt
    ''' on each request. When unset it returns Nothing, which VB string comparison treats as equal
    ''' to "", so the empty checks skip it.
    ''' </summary>
    Public Property XmlString() As String
        Get
            Return Me.ViewState("XmlString")
        End Get
        Set(ByVal value As String)
            Me.ViewState("XmlString") = value
        End Set
    End Property
   
    ''' <summary>
    ''' Filter text shared by the handlers. It starts empty on each request, so the first list bound
    ''' in Page_Load gets an empty filter.
    ''' </summary>
    Dim SQLstr As String = ""
    ''' <summary>
    ''' Set only by GetXml from RVOTHER. It names the source form to select and is separate from the
    ''' DataSchema query-string value.
    ''' </summary>
    Dim DataSchema As String = ""
    Dim TargetSchema As String = ""
    ''' <summary>
    ''' The ItemDataBound handlers build their dropdown options from these arrays, so BindGrid1 must
    ''' fill them before either grid binds.
    ''' </summary>
    Dim dv1() As DataRow
    Dim dv2() As DataRow
    ''' <summary>
    ''' Saved mappings from the RVFIELD and RVQUERY tables. They stay Nothing unless GetXml ran in
    ''' this request, and then BindGrid1 leaves every mapping blank.
    ''' </summary>
    Dim dtField As DataTable
    Dim dtQuery As DataTable
    ''' <summary>
    ''' Doubles single quotes so a value can sit inside the quoted literals of the filter
    ''' expressions, e.g. a'b becomes a''b. Nothing becomes "".
    ''' </summary>
    Private Shared Function FilterLiteral(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function
    Private Sub SetImportData_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If dtField IsNot Nothing Then dtField.Dispose()
        If dtQuery IsNot Nothing Then dtQuery.Dispose()
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Lists and captions are built only on the first request; postbacks rely on view state and
        ' the handlers below.
        If IsPostBack Then Exit Sub
        pid.DataBind(iXmlProvider.GetDataView("approcess", SQLstr, "porder asc"), True)
        IDataGrid1.Attributes("bordercolor") = "#666666"
        IDataGrid1.Caption = iMessage.GetString("gen01fieldg_datavalued")
        IDataGrid1.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
        IDataGrid1.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fname")
        IDataGrid1.Columns(2).HeaderText = iMessage.GetString("ImportData_Fid")
        IDataGrid2.Attributes("bordercolor") = "#666666"
        IDataGrid2.Caption = iMessage.GetString("gen01fieldg_Query")
        IDataGrid2.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
        IDataGrid2.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fname")
        IDataGrid2.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_codedf")
        ' Looks up the form named by the query string and takes the pgid of its first row, sorted
        ' by gid descending. That module's 'bg' forms become the target choices.
        SQLstr = String.Format("gid='{0}'", FilterLiteral(Request.QueryString("DataSchema")))
        SQLstr = String.Format("pgid='{0}' and formtype='bg'", FilterLiteral(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc")(0)("pgid").ToString()))
        tgid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), False)
        tgid.RegisterScript()
    End Sub
    Protected Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' Rebinds the module list, then the form list using the module value left after that
        ' rebind. Only 'g' forms are listed here, while the module handler and XmlBtnQuery also
        ' list 'QU' forms.
        SQLstr = "pid='" & FilterLiteral(pid.iValue) & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
        SQLstr = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "' and formtype='g'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
        pgid.iUpdatePanel = UpdatePanel1
        pgid.RegisterScript()
        gid.iUpdatePanel = UpdatePanel2
        gid.RegisterScript()
        BindGrid1()
    End Sub
    Protected Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        SQLstr = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "' and (formtype='g'or formtype='QU')"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
        gid.iUpdatePanel = UpdatePanel2
        gid.RegisterScript()
        BindGrid1()
    End Sub
    Protected Sub gid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gid.SelectedIndexChanged
        BindGrid1()
    End Sub
    Private Sub BindGrid1()
        ' Must come before the DataBind calls below, because the row dropdowns are built from dv1
        ' and dv2.
        dv1 = iXmlProvider.SelectRecords("apfield", "gid='" & FilterLiteral(gid.iValue) & "'", "porder asc")
        dv2 = iXmlProvider.SelectRecords("apfield", "gid='" & FilterLiteral(Request.QueryString("DataSchema")) & "'", "porder asc")
        Dim dt As New DataTable("aa")
        dt.Columns.Add(New DataColumn("fid", GetType(String)))
        dt.Columns.Add(New DataColumn("fname", GetType(String)))
        dt.Columns.Add(New DataColumn("fid2", GetType(String)))
        dt.Columns.Add(New DataColumn("isdisplay", GetType(String)))
        Dim dv() As DataRow = iXmlProvider.SelectRecords("apfield", "gid='" & FilterLiteral(tgid.iValue) & "'", "porder asc")
        For Each drv As DataRow In dv
            Dim dr As DataRow = dt.NewRow
            dr("fid") = drv("fid")
            dr("fname") = iMessage.GetTitle(drv("titlekey1"), drv("fname"))
            dr("fid2") = ""
            dr("isdisplay") = "0"
            Try
                ' Copies fid2 when RVFIELD has a row with the same fid. When none matches,
                ' indexing the empty result throws and the empty catch leaves fid2 blank.
                If dtField IsNot Nothing Then
                    Dim dff() As DataRow = dtField.Select("fid='" + drv("fid") + "'")
                    If dff IsNot Nothing Then
                        dr("fid2") = dff(0)("fid2")
                    End If
                    dff = Nothing
                End If
            Catch ex As Exception

            End Try
            dt.Rows.Add(dr)
        Next
        IDataGrid1.DataSource = dt
        IDataGrid1.DataBind()
        IDataGrid1.iUpdatePanel = UpdatePanel3
        IDataGrid1.RegisterScript()
        ' The first grid is already bound, so the same table is emptied and refilled with the
        ' source form's query fields.
        dt.Rows.Clear()
        dv = iXmlProvider.SelectRecords("apfield", "gid='" & FilterLiteral(gid.iValue) & "' and isquery='1'", "porder asc")
        For Each drv As DataRow In dv
            Dim dr As DataRow = dt.NewRow
            dr("fid") = drv("fid")
            dr("fname") = iMessage.GetTitle(drv("titlekey1"), drv("fname"))
            dr("fid2") = ""
            dr("isdisplay") = "0"
            Try
                If dtQuery IsNot Nothing Then
                    Dim dff() As DataRow = dtQuery.Select("fid='" + drv("fid") + "'")
                    If dff IsNot Nothing Then
                        dr("fid2") = dff(0)("fid2")
                        ' Query rows also restore the saved isdisplay flag. Otherwise it stays
                        ' "0".
                        dr("isdisplay") = dff(0)("isdisplay")
                    End If
                    dff = Nothing
                End If
            Catch ex As Exception

            End Try
            dt.Rows.Add(dr)
        Next
        IDataGrid2.DataSource = dt
        IDataGrid2.DataBind()
        IDataGrid2.iUpdatePanel = UpdatePanel4
        IDataGrid2.RegisterScript()
        dv = Nothing
    End Sub
    Private Sub IDataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles IDataGrid1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim dd As New iDropDownList
                ' The empty first option lets a row stay unmapped.
                dd.Items.Add(New ListItem("", ""))
                For Each dr As DataRow In dv1
                    Try
                        ' Each option shows the field name and carries its fid as the value. A row
                        ' that fails to convert is skipped by the empty catch.
                        dd.Items.Add(New ListItem(dr("fname"), dr("fid")))
                    Catch ex As Exception

                    End Try
                Next
                dd.iValue = e.Item.DataItem("fid2")
                e.Item.Cells(2).Controls.Add(dd)
        End Select
    End Sub
    Private Sub IDataGrid2_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles IDataGrid2.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim dd As New iDropDownList
                dd.Items.Add(New ListItem("", ""))
                ' Options here come from the query-string form, not from the selected source form.
                For Each dr As DataRow In dv2
                    Try
                        dd.Items.Add(New ListItem(dr("fname"), dr("fid")))
                    Catch ex As Exception

                    End Try
                Next
                dd.iValue = e.Item.DataItem("fid2")
                e.Item.Cells(2).Controls.Add(dd)
        End Select
    End Sub
    Private Sub GetXml()
        If XmlString <> "" Then
            Dim xmlDs As New DataSet
            Dim xmlStrR As StringReader = New StringReader(XmlString)
            Try
                Dim xmlSettings As New System.Xml.XmlReaderSettings
                ' DTDs are rejected and no resolver is set, so the pasted text cannot make the
                ' reader load external entities.
                xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                xmlSettings.XmlResolver = Nothing
                Using xmlRdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(xmlStrR, xmlSettings)
                    xmlDs.ReadXml(xmlRdr, XmlReadMode.InferSchema)
                End Using
                Try
                    ' A missing table yields Nothing rather than an exception, which leaves that
                    ' grid without saved mappings.
                    dtField = xmlDs.Tables("RVFIELD")
                Catch ex As Exception
                End Try
                Try
                    dtQuery = xmlDs.Tables("RVQUERY")
                Catch ex As Exception
                End Try
                ' RVOTHER needs a first row with all five columns. Otherwise the exception reaches
                ' XmlBtnQuery, which shows it as an alert.
                DataSchema = xmlDs.Tables("RVOTHER").Rows(0)("DataSchema")
                tWidth.iValue = xmlDs.Tables("RVOTHER").Rows(0)("tWidth")
                tHeight.iValue = xmlDs.Tables("RVOTHER").Rows(0)("tHeight")
                IsQuery.iValue = xmlDs.Tables("RVOTHER").Rows(0)("IsQuery")
                TargetSchema = xmlDs.Tables("RVOTHER").Rows(0)("TargetDataSchema")
            Finally
                ' Closes the reader even when parsing or a column lookup throws.
                xmlStrR.Dispose()
            End Try
        End If
    End Sub
    Private Sub XmlBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XmlBtn.Click
        XmlString = XmlSetting.Text
        XmlBtnQuery()
    End Sub
    Private Sub XmlBtnQuery()
        If XmlString = "" Then
            Exit Sub
        End If
        Try
            ' GetXml first sets DataSchema, TargetSchema and the mapping tables. Each list is then
            ' rebound before its value is set, since binding replaces the items, and BindGrid1
            ' runs last so the grids use the loaded mappings.
            GetXml()
            pgid.iUpdatePanel = UpdatePanel1
            gid.iUpdatePanel = UpdatePanel2
            If DataSchema <> "" Then
                ' Works back from the saved source form to its module and process, so the cascade
                ' matches a manual selection.
                Dim pgid1 As String = ModularService.GetPgid(DataSchema)
                pid.iValue = ModularService.GetPid(pgid1)
                SQLstr = "pid='" & FilterLiteral(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
                pgid.iValue = pgid1
                SQLstr = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "' and (formtype='g'or formtype='QU')"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
                gid.iValue = DataSchema
                SQLstr = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "' and formtype='bg'"
                tgid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), False)
                tgid.iValue = TargetSchema
                BindGrid1()
            End If
        Catch ex As Exception
            ' Malformed XML or a missing RVOTHER row ends up here. The message is encoded so
            ' quotes in it cannot break the alert script.
            System.Web.UI.ScriptManager.RegisterStartupScript(Me, Me.GetType(), "XmlBtnError", "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(ex.Message) & "');", True)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds both grids, although only the first one depends on the target form.
    ''' </summary>
    Private Sub tgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tgid.SelectedIndexChanged
        BindGrid1()
    End Sub
End Class
