Imports Belneren.Web.Utility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Xml
Imports System.Web
Imports System.Web.Caching
Imports System.IO
Imports Belneren.Web.DataAccess

Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI


Partial Class SetiSelectForm
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Builds a select-form configuration from a chosen process, model and form group. It lists the
    ''' display and query fields of that form group, or rebuilds the field lists by running a SQL
    ''' text. That text is assembled from DDLConditions, which is read from a pasted XML setting.
    ''' XmlString keeps that XML in view state across postbacks. Each request re-reads it into
    ''' dtField and dtQuery, and the RVOTHER row fills the page controls. XmlBtnQuery either calls
    ''' BindGrid (setting type index 0) or walks from DataSchema back to pid and pgid and calls
    ''' BindGrid1. ExecuteBtn reloads the tables and calls BindGrid.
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
    ''' Filter text reused by the cascading list handlers; it is a page field, so it starts empty on
    ''' every request, and Page_Load passes that empty text as the process filter.
    ''' </summary>
    Dim SQLstr As String = ""
    ''' <summary>
    ''' Set by GetXml from the RVOTHER row; XmlBtnQuery treats it as a gid and derives pgid and pid
    ''' from it.
    ''' </summary>
    Dim DataSchema As String = ""
    ''' <summary>
    ''' Setting tables parsed from XmlString; they live only for the current request, so each
    ''' postback must parse the XML again before BindGrid can use them.
    ''' </summary>
    Private dtField, dtQuery As DataTable

    Private Sub SetImportData_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed

        If dtField IsNot Nothing Then dtField.Dispose()
        If dtQuery IsNot Nothing Then dtQuery.Dispose()

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Lists and grid headers are set up once; later postbacks rely on the controls' own view
        ' state.
        If Not IsPostBack Then
            pid.DataBind(iXmlProvider.GetDataView("approcess", SQLstr, "porder asc"), True)
            ContentGrid2.Attributes("bordercolor") = "#666666"
            ContentGrid2.Caption = iMessage.GetString("gen01fieldg_datavalued")
            ContentGrid2.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
            ContentGrid2.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fname")
            QueryGrid2.Attributes("bordercolor") = "#666666"
            QueryGrid2.Caption = iMessage.GetString("gen01fieldg_Query")
            QueryGrid2.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
            QueryGrid2.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fname")
            ContentGrid.Attributes("bordercolor") = "#666666"
            ContentGrid.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
            ContentGrid.Columns(1).HeaderText = "Grid" & iMessage.GetString("gen01fieldg_fname")
            QueryGrid.Attributes("bordercolor") = "#666666"
            QueryGrid.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
            QueryGrid.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_Query") & iMessage.GetString("gen01fieldg_fname")
            ExecuteBtn.Text = iMessage.GetString("btn_Execute")
            ' Does nothing unless XmlString already holds text in view state.
            XmlBtnQuery()
        End If
    End Sub
    Protected Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged

        ' Cascade on process change: pgid is rebound for the chosen pid, then gid is rebound using
        ' whatever pgid value the control holds after that rebind. This filter allows only
        ' formtype 'g', while the pgid handler also allows 'QU'.
        SQLstr = "pid='" & pid.iValue & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
        SQLstr = "pid='" & pid.iValue & "' and pgid='" & pgid.iValue & "' and formtype='g'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
        ' Attaching each list to its update panel and registering its script lets the refreshed
        ' list render during a partial postback.
        Me.pgid.iUpdatePanel = Me.UpdatePanel1
        Me.pgid.RegisterScript()
        Me.gid.iUpdatePanel = Me.UpdatePanel2
        Me.gid.RegisterScript()
        BindGrid1()

    End Sub
    Protected Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        SQLstr = "pid='" & pid.iValue & "' and pgid='" & pgid.iValue & "' and (formtype='g'or formtype='QU')"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
        Me.gid.iUpdatePanel = Me.UpdatePanel2
        Me.gid.RegisterScript()

        BindGrid1()
    End Sub
    Protected Sub gid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gid.SelectedIndexChanged
        BindGrid1()
    End Sub
    ''' <summary>
    ''' Builds one fid/fname table from the apfield rows of the current gid. Rows with isdisplay='1'
    ''' feed both display-field lists and ContentGrid2. The same table is then emptied and refilled
    ''' with query rows (isquery='1' and IsDisplayqr='1') for QueryGrid2, always in porder order.
    ''' </summary>
    Private Sub BindGrid1()
        Dim dtN As New DataTable("aa")
        dtN.Columns.Add(New DataColumn("fid", GetType(System.String)))
        dtN.Columns.Add(New DataColumn("fname", GetType(System.String)))
        Dim DV As DataView = iXmlProvider.GetDataView("apfield", "gid='" & gid.iValue & "' and isdisplay='1'", "porder asc")
        For Each r As DataRowView In DV
            Dim dr = dtN.NewRow
            dr("fid") = r("fid")
            dr("fname") = r("fname")
            dtN.Rows.Add(dr)
        Next
        datatextd.DataSource = dtN
        datatextd.DataBind()
        Me.datatextd.iUpdatePanel = Me.UpdatePanel7
        Me.datatextd.RegisterScript()
        datavalued.DataSource = dtN
        datavalued.DataBind()
        Me.datavalued.iUpdatePanel = Me.UpdatePanel8
        Me.datavalued.RegisterScript()
        ContentGrid2.DataSource = dtN
        ContentGrid2.DataBind()
        Me.ContentGrid2.iUpdatePanel = Me.UpdatePanel3
        Me.ContentGrid2.RegisterScript()
        ' The controls above were bound already, so the table can be cleared and reused for the
        ' query field list.
        dtN.Rows.Clear()
        DV = iXmlProvider.GetDataView("apfield", "gid='" & gid.iValue & "' and isquery='1' and IsDisplayqr='1'", "porder asc")
        For Each r As DataRowView In DV
            Dim dr = dtN.NewRow
            dr("fid") = r("fid")
            dr("fname") = r("fname")
            dtN.Rows.Add(dr)
        Next
        QueryGrid2.DataSource = dtN
        QueryGrid2.DataBind()
        Me.QueryGrid2.iUpdatePanel = Me.UpdatePanel4
        Me.QueryGrid2.RegisterScript()
        DV = Nothing
    End Sub
    ''' <summary>
    ''' Each data row gets editable text boxes for the caption (cell 1, width 100) and the sort
    ''' order (cell 2, width 30). A value that cannot be read or assigned leaves the box blank
    ''' instead of failing the bind.
    ''' </summary>
    Private Sub ContentGrid_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles ContentGrid.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim ItemTemp As New iTextBox
                ItemTemp.Width = New Unit(100)
                Try
                    ItemTemp.iValue = e.Item.DataItem("fname")
                Catch ex As Exception

                End Try
                e.Item.Cells(1).Controls.Add(ItemTemp)


                ItemTemp = New iTextBox
                ItemTemp.Width = New Unit(30)
                Try
                    ItemTemp.iValue = e.Item.DataItem("porder")
                Catch ex As Exception

                End Try
                e.Item.Cells(2).Controls.Add(ItemTemp)


        End Select
    End Sub
    ''' <summary>
    ''' Like ContentGrid's rows, with an added check box in cell 2 bound to isCheck. isCheck stays
    ''' empty when no RVQUERY row matched, and any assignment error is swallowed.
    ''' </summary>
    Private Sub QueryGrid_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles QueryGrid.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem
                Dim ItemTemp As New iTextBox
                ItemTemp.Width = New Unit(100)
                Try
                    ItemTemp.iValue = e.Item.DataItem("fname")
                Catch ex As Exception

                End Try
                e.Item.Cells(1).Controls.Add(ItemTemp)

                Dim Itemchk As New iCheckBox
                Try
                    Itemchk.iValue = e.Item.DataItem("isCheck")
                Catch ex As Exception

                End Try
                e.Item.Cells(2).Controls.Add(Itemchk)

                ItemTemp = New iTextBox
                ItemTemp.Width = New Unit(30)
                Try
                    ItemTemp.iValue = e.Item.DataItem("porder")
                Catch ex As Exception

                End Try
                e.Item.Cells(3).Controls.Add(ItemTemp)


        End Select
    End Sub
    ''' <summary>
    ''' Parses XmlString with DTDs prohibited and no resolver. RVFIELD and RVQUERY may be absent, in
    ''' which case the tables stay Nothing. The RVOTHER fields are copied into the page controls,
    ''' and any failure is reported to the user through a message box.
    ''' </summary>
    Private Sub GetXml()
        If XmlString <> "" Then

            Dim ds As New DataSet
            Dim xmlread As New StringReader(XmlString)
            Try
                Dim readerSettings As New XmlReaderSettings
                readerSettings.DtdProcessing = DtdProcessing.Prohibit
                readerSettings.XmlResolver = Nothing
                Using safeReader As XmlReader = XmlReader.Create(xmlread, readerSettings)
                    ds.ReadXml(safeReader, XmlReadMode.InferSchema)
                End Using

                Try
                    dtField = ds.Tables("RVFIELD")
                Catch ex As Exception
                End Try
                Try
                    dtQuery = ds.Tables("RVQUERY")
                Catch ex As Exception
                End Try
                ' RVOTHER must exist and hold at least one row; otherwise control jumps to the
                ' Catch, and this and the later controls keep their previous values.
                Dim dr As DataRow = ds.Tables("RVOTHER").Rows(0)
                DataSchema = dr("DataSchema")
                tWidth.iValue = dr("tWidth")
                tHeight.iValue = dr("tHeight")
                IsQuery.iValue = dr("IsQuery")
                SelectFormType.iValue = dr("SettingType")

                DDLConditions.iValue = dr("DataSource")
                ' The two list selections are parked in view state because the lists have no
                ' options yet; BindGrid applies them after binding.
                ViewState("datatextd") = dr("DataTextD")
                ViewState("datavalued") = dr("DataValueD")
                datatextl.iValue = dr("datatextl")
                extbname.iValue = dr("extbname")
                JoinConditions.iValue = dr("JoinConditions")
            Catch ex As Exception
                iMessage.MsgBox(Me, ex.Message)
            End Try
            xmlread.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' dtField and dtQuery are empty on this new request, so they are reloaded before BindGrid
    ''' reads them.
    ''' </summary>
    Protected Sub ExecuteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteBtn.Click
        LoadXmlTables()
        BindGrid()
    End Sub
    Private Sub LoadXmlTables()
        ' Skips parsing when there is no XML or when either table was already filled during this
        ' request, for example by GetXml.
        If XmlString = "" OrElse dtField IsNot Nothing OrElse dtQuery IsNot Nothing Then Return
        Try
            Dim ds As New DataSet
            Dim readerSettings As New XmlReaderSettings
            readerSettings.DtdProcessing = DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing
            Using xmlread As New StringReader(XmlString)
                Using safeReader As XmlReader = XmlReader.Create(xmlread, readerSettings)
                    ds.ReadXml(safeReader, XmlReadMode.InferSchema)
                End Using
            End Using
            dtField = ds.Tables("RVFIELD")
            dtQuery = ds.Tables("RVQUERY")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Two passes share one table. The first parses DDLConditions into placeholder fields for
    ''' QueryGrid while assembling the SQL text fstr. The second runs fstr and turns each result
    ''' column into a ContentGrid row, which also becomes the options of the display-field lists.
    ''' </summary>
    Private Sub BindGrid()
        Dim dt As New DataTable("dtX")
        dt.Columns.Add(New DataColumn("fid", GetType(System.String)))
        dt.Columns.Add(New DataColumn("fname", GetType(System.String)))
        dt.Columns.Add(New DataColumn("isCheck", GetType(System.String)))
        dt.Columns.Add(New DataColumn("porder", GetType(System.String)))
        Dim DV As DataView
        Dim dro As IDataReader
        Dim fstr As String = ""
        ' Pieces are split on "@@"; a piece with "#" is a placeholder named by the text before
        ' "#", and any other piece is copied into fstr as is. Example: "select * from t where
        ' a='@@code#1@@'" gives fstr "select * from t where a='code'" and one row with fid "code"
        ' and porder "010". A placeholder not preceded by a quote becomes 0.
        If DDLConditions.iValue <> "" Then
            Dim position As Integer = 1
            For Each Item As String In Split(DDLConditions.iValue, "@@")
                Dim fd As String
                If Item.IndexOf("#") > -1 Then
                    fd = Microsoft.VisualBasic.Left(Item, Item.IndexOf("#"))
                    ' A repeated or empty field name adds no grid row, but the placeholder is
                    ' still substituted into fstr and still advances position.
                    If fd <> "" AndAlso Not (dt.Select("fid='" & fd & "'").Length > 0) Then
                        Dim dr = dt.NewRow
                        dr("fid") = fd
                        dr("fname") = fd
                        ' Default order is position times 10, zero-padded to three characters:
                        ' position 1 gives "010" and 12 gives "120".
                        dr("porder") = Microsoft.VisualBasic.Right("000" & (position * 10).ToString, 3)
                        Try
                            If Not dtQuery Is Nothing Then
                                Dim ro() As DataRow = dtQuery.Select("fid='" & fd & "'")
                                ' Select returns an empty array rather than Nothing, so an
                                ' unmatched field raises at ro(0), and the Catch keeps the default
                                ' caption and order.
                                If Not ro Is Nothing Then
                                    dr("fname") = ro(0)("fname")
                                    dr("isCheck") = ro(0)("isCheck")
                                    dr("porder") = ro(0)("porder")
                                End If
                                ro = Nothing
                            End If
                        Catch ex As Exception
                        End Try
                        dt.Rows.Add(dr)
                    End If
                    If Microsoft.VisualBasic.Right(fstr, 1) = "'" Then
                        fstr = fstr & fd
                    Else
                        fstr = fstr & "0"
                    End If
                    position = position + 1
                Else
                    fstr = fstr & Item
                End If
            Next
        End If
        DV = dt.DefaultView
        ' porder is a string column, so this is a text sort; the three-digit padding keeps it in
        ' numeric order.
        DV.Sort = "porder"
        QueryGrid.DataSource = DV

        QueryGrid.DataBind()
        Me.QueryGrid.iUpdatePanel = Me.UpdatePanel6
        Me.QueryGrid.RegisterScript()
        ' QueryGrid is already bound, so the table is emptied and reused for the result-set
        ' columns.
        dt.Rows.Clear()
        DV = Nothing
        Dim sd As BaseDataProvider
        sd = DbSelector.GetDbClass
        Try
        ' Only the column names of the result are used; no data rows are read.
        dro = sd.GetDataReader(fstr)
        For j As Integer = 0 To dro.FieldCount - 1
            Dim fdn As String = dro.GetName(j)
            If Not (dt.Select("fid='" & fdn & "'").Length > 0) Then
                Dim dr = dt.NewRow
                dr("fid") = fdn
                dr("fname") = fdn
                ' The default order comes from the column position, (j+1)*10; a matching RVFIELD
                ' row overrides both caption and order.
                dr("porder") = Microsoft.VisualBasic.Right("000" & ((j + 1) * 10).ToString, 3)
                Try
                    If Not dtField Is Nothing Then
                        Dim ro() As DataRow = dtField.Select("fid='" & fdn & "'")
                        If Not ro Is Nothing Then
                            dr("fname") = ro(0)("fname")
                            dr("porder") = ro(0)("porder")
                        End If
                        ro = Nothing
                    End If
                Catch ex As Exception
                End Try


                dt.Rows.Add(dr)
            End If
        Next
        Finally
            ' The reader and connection are released even when the query fails; that exception
            ' still leaves BindGrid because there is no Catch.
            If dro IsNot Nothing Then dro.Close()
            sd.Disconnect()
            sd.Dispose()
        End Try
        DV = dt.DefaultView
        DV.Sort = "porder"
        ContentGrid.DataSource = DV
        ContentGrid.DataBind()
        Me.ContentGrid.iUpdatePanel = Me.UpdatePanel5
        Me.ContentGrid.RegisterScript()

        datatextd.DataSource = DV
        datatextd.DataBind()
        Try
            ' The saved selections apply only after the options exist; the view state entries are
            ' set only when GetXml has run on an earlier request.
            datatextd.iValue = ViewState("datatextd")
        Catch ex As Exception
        End Try

        Me.datatextd.iUpdatePanel = Me.UpdatePanel7
        Me.datatextd.RegisterScript()
        datavalued.DataSource = DV
        datavalued.DataBind()
        Try
            datavalued.iValue = ViewState("datavalued")
        Catch ex As Exception
        End Try

        Me.datavalued.iUpdatePanel = Me.UpdatePanel8
        Me.datavalued.RegisterScript()

    End Sub
    ''' <summary>
    ''' The pasted XML is stored in view state first, so later postbacks such as ExecuteBtn can
    ''' parse it again.
    ''' </summary>
    Private Sub XmlBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XmlBtn.Click
        XmlString = XmlSetting.Text
        XmlBtnQuery()

    End Sub
    Private Sub XmlBtnQuery()
        If XmlString <> "" Then
            GetXml()
            pgid.iUpdatePanel = UpdatePanel1
            gid.iUpdatePanel = UpdatePanel2
            ' Index 0 rebuilds everything from the stored SQL text. Any other type rebinds the
            ' lists in pid, pgid, gid order, so each value is set only after its list has been
            ' filled with options that can hold it.
            If SelectFormType.SelectedIndex = 0 Then
                BindGrid()
            Else
                If DataSchema <> "" Then
                    Dim strPid, strPgid As String
                    strPgid = ModularService.GetPgid(DataSchema)
                    strPid = ModularService.GetPid(strPgid)
                    pid.iValue = strPid
                    SQLstr = "pid='" & pid.iValue & "'"
                    pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)
                    pgid.iValue = strPgid
                    SQLstr = "pid='" & pid.iValue & "' and pgid='" & pgid.iValue & "' and (formtype='g'or formtype='QU')"
                    gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
                    ' DataSchema is used directly as the form-group key whose fields BindGrid1
                    ' then lists.
                    gid.iValue = DataSchema
                    BindGrid1()
                End If
            End If
        End If
    End Sub

End Class
