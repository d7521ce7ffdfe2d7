Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Namespace UI.WebControls
    ''' <summary>
    ''' 報表: the report of the program whose gid is LinkToolBar.DataSchema. Its query is the
    ''' apmodelg qryfilter of that gid, filled with the values of the criteria controls named in
    ''' QueryCondition (placeholders @name#r@ = value, @name#e@ = value or "zzz…" when empty,
    ''' @name#s@ = Session item, as 008 iViewer and 021 Hdb fill them). The columns are the apfield
    ''' rows of the gid with isprint='1' (porder), else every column of the query. The report shows
    ''' one page of numonpage rows; the toolbar's buttons move the page or export all rows
    ''' (ExportData.ExportToData, file in common/tmp).
    ''' </summary>
    <ToolboxData("<{0}:iReport runat=server></{0}:iReport>")> _
    Public Class iReport
        Inherits CompositeControl

        Private _LinkToolBar As iReportToolBar
        Private Grid As DataGrid
        Private Title As Literal
        Private PageInfo As Literal

        ''' <summary>
        ''' Set on every request (Page_Load), so it is not kept in view state.
        ''' </summary>
        <Browsable(False)> _
        Public Property LinkToolBar() As iReportToolBar
            Get
                Return _LinkToolBar
            End Get
            Set(ByVal value As iReportToolBar)
                _LinkToolBar = value
            End Set
        End Property

        ''' <summary>
        ''' ID of the criteria table (the pages write "InputTable").
        ''' </summary>
        <Category("Belneren")> _
        Public Property DataContainer() As String
            Get
                Return ViewState("_DataContainer")
            End Get
            Set(ByVal value As String)
                ViewState("_DataContainer") = value
            End Set
        End Property

        ''' <summary>
        ''' Comma list of the criteria control IDs, e.g. "compid,ddate,endddate,".
        ''' </summary>
        <Category("Belneren")> _
        Public Property QueryCondition() As String
            Get
                Return ViewState("_QueryCondition")
            End Get
            Set(ByVal value As String)
                ViewState("_QueryCondition") = value
            End Set
        End Property

        Private Property PageIndex() As Integer
            Get
                If ViewState("_PageIndex") Is Nothing Then Return 0
                Return ViewState("_PageIndex")
            End Get
            Set(ByVal value As Integer)
                ViewState("_PageIndex") = value
            End Set
        End Property

        Private Property PageCount() As Integer
            Get
                If ViewState("_PageCount") Is Nothing Then Return 0
                Return ViewState("_PageCount")
            End Get
            Set(ByVal value As Integer)
                ViewState("_PageCount") = value
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub CreateChildControls()
            Controls.Clear()
            Title = New Literal
            Grid = New DataGrid
            Grid.ID = "ReportGrid"
            Grid.AllowPaging = True
            Grid.PagerStyle.Visible = False
            ' Not kept in view state (its columns are made in code): a postback that does not move
            ' the report binds it again in PreRender.
            Grid.EnableViewState = False
            Grid.CellPadding = 2
            PageInfo = New Literal
            Controls.Add(Title)
            Controls.Add(Grid)
            Controls.Add(PageInfo)
        End Sub

        Public Sub QueryAction()
            PageIndex = 0
            BindReport(True)
        End Sub

        Public Sub toFirstPage()
            PageIndex = 0
            BindReport(False)
        End Sub

        Public Sub toPreviousPage()
            If PageIndex > 0 Then PageIndex -= 1
            BindReport(False)
        End Sub

        Public Sub toNextPage()
            PageIndex += 1
            BindReport(False)
        End Sub

        Public Sub toLastPage()
            PageIndex = Integer.MaxValue
            BindReport(False)
        End Sub

        ''' <summary>
        ''' page counts from 1, as the toolbar's Go box shows it.
        ''' </summary>
        Public Sub toGotoPage(ByVal page As Integer)
            PageIndex = page - 1
            BindReport(False)
        End Sub

        ''' <summary>
        ''' Writes every row of the report (no paging) to common/tmp and opens exportwindow.aspx.
        ''' </summary>
        Public Sub ExportAction()
            Dim dv As DataView = GetReportData()
            If dv Is Nothing Then Return
            Dim export As New DataGrid
            SetColumns(export, dv)
            export.Page = Me.Page
            export.DataSource = dv
            export.DataBind()
            ExportData.ExportToData(export, LinkToolBar.DataSchema)
            export.Dispose()
        End Sub

        Private _Bound As Boolean = False

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            If Not _Bound And PageCount > 0 And Not LinkToolBar Is Nothing Then BindReport(False)
        End Sub

        Private Sub BindReport(ByVal showEmpty As Boolean)
            EnsureChildControls()
            _Bound = True
            Dim dv As DataView = GetReportData()
            If dv Is Nothing Then Return
            Dim gridRow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", LinkToolBar.DataSchema)
            Dim size As Integer = 20
            If Not IsDBNull(gridRow("numonpage")) AndAlso Val(gridRow("numonpage")) > 0 Then size = Val(gridRow("numonpage"))
            PageCount = IIf(dv.Count = 0, 0, (dv.Count - 1) \ size + 1)
            If PageIndex >= PageCount Then PageIndex = Math.Max(PageCount - 1, 0)
            If PageIndex < 0 Then PageIndex = 0
            Grid.Columns.Clear()
            SetColumns(Grid, dv)
            Grid.PageSize = size
            Grid.CurrentPageIndex = PageIndex
            Grid.DataSource = dv
            Grid.DataBind()
            ' The program's name as the title (as 008 iViewer sets CrReport_Title); none when it has no apmodel row.
            Try
                Dim model As DataRow = ModularService.GetApModel(gridRow("pgid"))
                Title.Text = "<div class='reporttitle'>" & HttpUtility.HtmlEncode(iMessage.GetTitle(model("titlekey"), CStr(model("name")))) & "</div>"
            Catch ex As Exception
            End Try
            PageInfo.Text = "<div class='reportpage'>" & IIf(PageCount = 0, 0, PageIndex + 1) & " / " & PageCount & "</div>"
            If dv.Count = 0 And showEmpty Then LinkToolBar.MsgBox(iMessage.GetString("No_Data_Found"))
        End Sub

        ''' <summary>
        ''' The report's rows for the current criteria, or Nothing (and a message) when its gid has
        ''' no query.
        ''' </summary>
        Private Function GetReportData() As DataView
            Dim gridRow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", LinkToolBar.DataSchema)
            Dim sql As String = ""
            If Not gridRow Is Nothing AndAlso Not IsDBNull(gridRow("qryfilter")) Then sql = gridRow("qryfilter")
            If Trim(sql) = "" Then
                LinkToolBar.MsgBox(iMessage.GetString("NotSettingSql"))
                Return Nothing
            End If
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Return db.GetDataView(GetRealSql(sql, RequestValue()))
            Finally
                db.Disconnect()
                db.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The values of the QueryCondition controls, found in the DataContainer or else on the page.
        ''' </summary>
        Private Function RequestValue() As NameValueCollection
            Dim values As New NameValueCollection
            Dim container As Control = Nothing
            If DataContainer <> "" Then container = NamingContainer.FindControl(DataContainer)
            For Each id As String In Split(QueryCondition, ",")
                id = Trim(id)
                If id = "" Then Continue For
                Dim ctl As Control = Nothing
                If Not container Is Nothing Then ctl = container.FindControl(id)
                If ctl Is Nothing Then ctl = NamingContainer.FindControl(id)
                If TypeOf ctl Is iWebControl Then
                    values(id) = CType(ctl, iWebControl).iValue
                ElseIf TypeOf ctl Is ITextControl Then
                    values(id) = CType(ctl, ITextControl).Text
                ElseIf TypeOf ctl Is System.Web.UI.HtmlControls.HtmlInputControl Then
                    values(id) = CType(ctl, System.Web.UI.HtmlControls.HtmlInputControl).Value
                Else
                    values(id) = Page.Request.Form(id)
                End If
            Next
            Return values
        End Function

        ''' <summary>
        ''' Fills @name#r@ (value, quotes doubled), @name#e@ (value, or "zzz…" when empty, the open
        ''' end of a range) and @name#s@ (Session item) as 008 iViewer does.
        ''' </summary>
        Private Shared Function GetRealSql(ByVal SqlString As String, ByVal values As NameValueCollection) As String
            Dim sql As String = ""
            For Each E As String In SqlString.Split("@"c)
                Dim f As String() = E.Split("#"c)
                If f.Length = 2 AndAlso (f(1) = "r" Or f(1) = "e" Or f(1) = "s") AndAlso f(0) <> "" AndAlso f(0).IndexOf(" ") < 0 Then
                    Select Case f(1)
                        Case "r"
                            sql &= Replace(values(f(0)), "'", "''")
                        Case "e"
                            Dim ev As String = values(f(0))
                            If Trim(ev) = "" Then ev = "zzzzzzzzzzzzzzzzzzzzzzzzzzzzzzz"
                            sql &= Replace(ev, "'", "''")
                        Case "s"
                            sql &= HttpContext.Current.Session.Item(f(0))
                    End Select
                Else
                    sql &= E
                End If
            Next
            Return sql
        End Function

        ''' <summary>
        ''' Report columns: the gid's apfield rows with isprint='1' in porder (title from titlekey1 /
        ''' fname, a joined name field as extbname_datatextl as in Hdb), else the query's own columns.
        ''' </summary>
        Private Sub SetColumns(ByVal grid As DataGrid, ByVal dv As DataView)
            Dim fields As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & Replace(LinkToolBar.DataSchema, "'", "''") & "' and isprint='1'", "porder asc")
            grid.AutoGenerateColumns = (fields.Length = 0)
            For Each f As DataRow In fields
                Dim col As New BoundColumn
                col.HeaderText = iMessage.GetTitle(f("titlekey1"), CStr(f("fname")))
                col.DataField = f("fid")
                If Trim(f("extbname")) <> "" And CStr(f("datatextl")) <> "" Then
                    Dim ext As String = Trim(f("extbname"))
                    If ext.IndexOf(" ") > -1 Then ext = Trim(Split(ext, " ")(1))
                    col.DataField = ext & "_" & f("datatextl")
                End If
                If Not dv.Table.Columns.Contains(col.DataField) Then Continue For
                Select Case CStr(f("fieldtype"))
                    Case "int", "intmoney"
                        col.DataFormatString = "{0:#,##0}"
                        col.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                    Case "money", "numeric"
                        col.DataFormatString = "{0:N}"
                        col.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                End Select
                grid.Columns.Add(col)
            Next
        End Sub
    End Class
End Namespace
