Imports System.Data
Imports Belneren.Web.UI.WebControls
Imports System.Collections.Specialized
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Web
Imports Belneren.Web.DataAccess
Imports System.IO
Imports System.Web

''' <summary>
''' A toolbar control that drives a CrystalReportViewer. Init builds the buttons, Load registers the
''' client click script and loads the access rights, and PreRender enables buttons from those
''' rights. BtnClick turns the posted button tag into paging, printing or export work. Data reaches
''' the report only through the shared ds DataSet, so ds has to be filled through SelectStr,
''' DataSourceDataTable or DataSourceDataSet before any report action runs in the same request.
''' </summary>
Public Class ToolBarCR
    Inherits iToolBar
    'DataSet
    Protected ds As New DataSet
    Protected ls_btndis As String
    ''' <summary>
    ''' Only the ReportViewer setter assigns this field. GetReport and the paging cases of BtnClick
    ''' use it directly, so the page must set ReportViewer before any button action runs.
    ''' </summary>
    Protected l_reportviewer As CrystalReportViewer
    ''' <summary>
    ''' This name goes on the table that the SelectStr setter loads, so set it before SelectStr.
    ''' </summary>
    Public TableName As String
    ''' <summary>
    ''' When this is empty, SelectStr uses the default DbSelector class. In VB an unset (Nothing)
    ''' string also equals "", so it takes the default too.
    ''' </summary>
    Public ConnectString As String

    <System.ComponentModel.Browsable(False)> _
    Public Property SelectStr() As String
        Get
            Return ViewState("sqlstr")
        End Get
        Set(ByVal value As String)
            Dim l_basedb As BaseDataProvider
            If ConnectString = "" Then
                l_basedb = DbSelector.GetDbClass()
            Else
                l_basedb = DbSelector.GetDbClass(ConnectString)
            End If

            ' An empty value skips the query but is still stored, which clears the saved SQL.
            If value <> "" Then
                Dim l_datatable As DataTable = l_basedb.GetDataTable(value)
                l_datatable.TableName = TableName
                ds.Tables.Add(l_datatable)
            End If
            ViewState("sqlstr") = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is ignored. IndexOf matches the table object itself, so setting the same instance
    ''' twice adds it once.
    ''' </summary>
    Public WriteOnly Property DataSourceDataTable() As System.Data.DataTable
        Set(ByVal Value As System.Data.DataTable)
            If Value IsNot Nothing Then
                If ds.Tables.IndexOf(Value) = -1 Then ds.Tables.Add(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This replaces ds completely, so any tables added earlier are dropped. Nothing keeps the
    ''' current set.
    ''' </summary>
    Public WriteOnly Property DataSourceDataSet() As System.Data.DataSet
        Set(ByVal Value As System.Data.DataSet)
            If Value IsNot Nothing Then
                ds = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The ID is kept in ViewState so that Load can compare __EVENTTARGET against it and detect
    ''' postbacks raised by the viewer.
    ''' </summary>
    Public Property ReportViewerID() As String
        Get
            Return ViewState("ReportViewerID")
        End Get
        Set(ByVal value As String)
            ViewState("ReportViewerID") = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property ReportViewer() As CrystalReportViewer
        Get
            Return l_reportviewer
        End Get
        Set(ByVal value As CrystalReportViewer)
            l_reportviewer = value
            ReportViewerID = l_reportviewer.ID
        End Set
    End Property

    Private l_report As ReportDocument
    <System.ComponentModel.Browsable(False)> _
    Public Property Report() As ReportDocument
        Get
            If l_report Is Nothing Then
                l_report = New ReportDocument
                Dim rptFile As New FileInfo(RptFileName)
                If Not rptFile.Exists Then
                    Throw New System.Exception("沒有找到" + ProgramID + "r.rpt檔案")
                End If
                l_report.Load(RptFileName)
            End If
            Return l_report
        End Get
        Set(ByVal value As ReportDocument)
            l_report = value
        End Set
    End Property
    ''' <summary>
    ''' With no stored name the default is ../ProjectID/ProgramIDr.rpt, mapped to a server path. For
    ''' example, ProjectID "A" and ProgramID "B" give MapPath("../A/Br.rpt"). A value that is set is
    ''' treated as a file name inside the same project folder.
    ''' </summary>
    Public Property RptFileName() As String
        Get
            If ViewState("_RptFileName") Is Nothing Then
                Return (HttpContext.Current.Server.MapPath("../" + ProjectID + "/" + ProgramID + "r.rpt"))
            Else
                Return HttpContext.Current.Server.MapPath("../" + ProjectID + "/" + ViewState("_RptFileName"))
            End If
        End Get
        Set(ByVal value As String)
            ViewState("_RptFileName") = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property ButtonsRight() As Access.AccessReport
        Get
            Return _ButtonsRight
        End Get
        Set(ByVal Value As Access.AccessReport)
            _ButtonsRight = Value
            IsQuery = _ButtonsRight.IsQuery
            IsExport = _ButtonsRight.IsExport
            IsPrint = _ButtonsRight.IsPrint
        End Set
    End Property
    Dim _ButtonsRight As Access.AccessReport
    <System.ComponentModel.Category("AccessRight")>
    Public Property IsQuery() As Boolean
        Get
            If ViewState("_IsQuery") Is Nothing Then
                Return False
            Else
                Return ViewState("_IsQuery")
            End If
        End Get
        Set(ByVal value As Boolean)
            ViewState("_IsQuery") = value
        End Set
    End Property
    <System.ComponentModel.Category("AccessRight")>
    Public Property IsExport() As Boolean
        Get
            If ViewState("_IsExport") Is Nothing Then
                Return False
            Else
                Return ViewState("_IsExport")
            End If
        End Get
        Set(ByVal value As Boolean)
            ViewState("_IsExport") = value
        End Set
    End Property

    <System.ComponentModel.Category("AccessRight")>
    Public Property IsPrint() As Boolean
        Get
            If ViewState("_IsPrint") Is Nothing Then
                Return False
            Else
                Return ViewState("_IsPrint")
            End If
        End Get
        Set(ByVal value As Boolean)
            ViewState("_IsPrint") = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property RequestValue() As NameValueCollection
        Get
            Return ViewState("RequestValue")
        End Get
        Set(ByVal Value As NameValueCollection)
            '複本存入 ViewState (Mono 的 QueryString 不能序列化)
            Dim l_value As NameValueCollection = Nothing
            ' Nothing stores Nothing. Otherwise Add copies every key and value into a fresh
            ' collection.
            If Value IsNot Nothing Then
                l_value = New NameValueCollection
                l_value.Add(Value)
            End If
            ViewState("RequestValue") = l_value
        End Set
    End Property
    ''' <summary>
    ''' This is Report when unset. Init sets it from the RenderMode query-string value on every
    ''' request.
    ''' </summary>
    Public Property RenderMode() As iRenderMode
        Get
            If ViewState("_RenderMode") Is Nothing Then
                Return iRenderMode.Report
            Else
                Return ViewState("_RenderMode")
            End If
        End Get
        Set(ByVal Value As iRenderMode)
            ViewState("_RenderMode") = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property PreButtonID As iButtonID
        Get
            If ViewState("_ButtonID") Is Nothing Then
                Return iButtonID.None
            Else
                Select Case ViewState("_ButtonID").ToString.ToLower
                    Case "query"
                        Return iButtonID.Query
                    Case "print"
                        Return iButtonID.Print
                    Case "save"
                        Return iButtonID.Save
                    Case "first"
                        Return iButtonID.FirstPage
                    Case "pre"
                        Return iButtonID.PreviousPage
                    Case "next"
                        Return iButtonID.NextPage
                    Case "last"
                        Return iButtonID.LastPage
                    Case "go"
                        Return iButtonID.Run
                    Case "pdf"
                        Return iButtonID.ExportPDF
                    Case "excel"
                        Return iButtonID.ExportExcel
                    Case "word"
                        Return iButtonID.ExportWord
                    Case Else
                        Return iButtonID.None
                End Select
            End If
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ButtonID As iButtonID
        Get
            Select Case Me.Tag.ToLower
                Case "query"
                    Return iButtonID.Query
                Case "print"
                    Return iButtonID.Print
                Case "save"
                    Return iButtonID.Save
                Case "first"
                    Return iButtonID.FirstPage
                Case "pre"
                    Return iButtonID.PreviousPage
                Case "next"
                    Return iButtonID.NextPage
                Case "last"
                    Return iButtonID.LastPage
                Case "go"
                    Return iButtonID.Run
                Case "pdf"
                    Return iButtonID.ExportPDF
                Case "excel"
                    Return iButtonID.ExportExcel
                Case "word"
                    Return iButtonID.ExportWord
                Case Else
                    Return iButtonID.None
            End Select
        End Get
    End Property
    ''' <summary>
    ''' This defaults to 1 when nothing has been stored.
    ''' </summary>
    Public Property TotalPageNumber As Integer
        Get
            If ViewState("TotalPageNumber") Is Nothing Then
                Return 1
            Else
                Return CInt(ViewState("TotalPageNumber"))
            End If
        End Get
        Set(ByVal value As Integer)
            ViewState("TotalPageNumber") = value
        End Set
    End Property
    ''' <summary>
    ''' Session "currentpage" is reset to 1 before the report is bound again, so a new query starts
    ''' from the first page.
    ''' </summary>
    Public Sub QueryAction()
        HttpContext.Current.Session("currentpage") = 1
        GetReport()
    End Sub
    ''' <summary>
    ''' Each branch binds ds, then points the report's export options at a disk file under
    ''' ../CrReport/tmp. The file name is ProgramID, an underscore, a 14-digit yyyyMMddHHmmss stamp,
    ''' an underscore, a 32-hex-digit GUID, and the extension, so exports made at the same moment do
    ''' not collide.
    ''' </summary>
    Protected Sub ExportAction(ByVal iExportFormat As ReportFormat)
        Dim reportFileName As String
        If iExportFormat = ReportFormat.Excel Then
            Dim l_excelFormatOpt As New ExcelFormatOptions
            Dim l_diskfileopt As New DiskFileDestinationOptions
            Report.SetDataSource(ds)
            l_excelFormatOpt.ExcelTabHasColumnHeadings = True
            l_excelFormatOpt.ExcelUseConstantColumnWidth = False
            Report.ExportOptions.ExportFormatType = ExportFormatType.Excel
            Report.ExportOptions.FormatOptions = l_excelFormatOpt
            Report.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
            reportFileName = ProgramID + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + "_" + Guid.NewGuid().ToString("N") + ".xls"
            l_diskfileopt.DiskFileName = HttpContext.Current.Server.MapPath("..\CrReport\tmp") + "\" + reportFileName
            Report.ExportOptions.DestinationOptions = l_diskfileopt
        ElseIf iExportFormat = ReportFormat.Word Then
            Dim exportOpts As New ExportOptions
            Dim l_wordoption As New DiskFileDestinationOptions
            Report.SetDataSource(ds)
            reportFileName = ProgramID + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + "_" + Guid.NewGuid().ToString("N") + ".doc"
            l_wordoption.DiskFileName = HttpContext.Current.Server.MapPath("..\CrReport\tmp") + "\" + reportFileName
            ' The newly created ExportOptions is replaced by the report's own options object, so
            ' the With block changes Report.ExportOptions directly, as the Excel branch does.
            exportOpts = Report.ExportOptions
            With exportOpts
                .ExportDestinationType = ExportDestinationType.DiskFile
                .DestinationOptions = l_wordoption
                .ExportFormatType = ExportFormatType.WordForWindows
            End With
        Else
            Dim exportOpts As New ExportOptions
            Dim l_diskfileopt As New DiskFileDestinationOptions
            Report.SetDataSource(ds)
            reportFileName = ProgramID + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + "_" + Guid.NewGuid().ToString("N") + ".pdf"
            l_diskfileopt.DiskFileName = HttpContext.Current.Server.MapPath("..\CrReport\tmp") + "\" + reportFileName
            exportOpts = Report.ExportOptions
            With exportOpts
                .ExportDestinationType = ExportDestinationType.DiskFile
                .DestinationOptions = l_diskfileopt
                .ExportFormatType = ExportFormatType.PortableDocFormat
            End With
        End If
        ' Export writes the file, and then the report and the data set are disposed. The browser
        ' then fetches the file through the popup below.
        Report.Export()
        l_report.Dispose()
        ds.Dispose()
        Dim window As String
        ' The popup opens exportwindow.aspx with the generated file name. It is registered under
        ' the key "SaveReport", so only one such script is emitted per request.
        window = "window.open('../CrReport/exportwindow.aspx?name=" & reportFileName & "','','" _
        & "height=200,width=500,resizable=yes,scrollbars=yes,status=no,toolbar=no,menubar=no,location=no');" & vbCr
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "SaveReport", window, True)

    End Sub
    ''' <summary>
    ''' This only binds the report again. The actual printing comes from the viewer, which GetReport
    ''' puts in ActiveX print mode.
    ''' </summary>
    Public Sub PrintAction()
        GetReport()
    End Sub
    Public Sub BtnClick()
        ' The paging cases call GetReport first because the viewer needs a ReportSource before it
        ' can move pages. Run reads the page number from the text box posted as ClientID_GoText.
        ' For example, "3" shows page 3, and non-numeric text does nothing.
        Select Case ButtonID
            Case iButtonID.Query
                QueryAction()
            Case iButtonID.Print
                PrintAction()
            Case iButtonID.FirstPage
                GetReport()
                l_reportviewer.ShowFirstPage()
            Case iButtonID.PreviousPage
                GetReport()
                l_reportviewer.ShowPreviousPage()
            Case iButtonID.NextPage
                GetReport()
                l_reportviewer.ShowNextPage()
            Case iButtonID.LastPage
                GetReport()
                l_reportviewer.ShowLastPage()
            Case iButtonID.Run
                Dim l_GoText As String = HttpContext.Current.Request(Me.ClientID + "_GoText")
                If IsNumeric(l_GoText) Then
                    GetReport()
                    l_reportviewer.ShowNthPage(CInt(l_GoText))
                End If
            Case iButtonID.ExportPDF
                ExportAction(ReportFormat.PDF)
            Case iButtonID.ExportExcel
                ExportAction(ReportFormat.Excel)
            Case iButtonID.ExportWord
                ExportAction(ReportFormat.Word)
        End Select
    End Sub
    ''' <summary>
    ''' AfterRender is hooked so that the report and data set are released only after the viewer has
    ''' produced its output. Each call adds another handler.
    ''' </summary>
    Private Sub GetReport()
        l_reportviewer.Visible = True
        l_reportviewer.PrintMode = PrintMode.ActiveX
        Report.SetDataSource(ds)
        l_reportviewer.ReportSource = Report
        AddHandler l_reportviewer.AfterRender, AddressOf PageUnload
    End Sub
    Private Sub PageUnload(ByVal sender As Object, ByVal e As HtmlReportRender.AfterRenderEvent)
        l_report.Dispose()
        ds.Dispose()
    End Sub
    ''' <summary>
    ''' This sets the formula field to Crystal's ToText over a quoted literal, doubling single
    ''' quotes. For example, O'Neil becomes ToText('O''Neil'). titleName must name a formula field
    ''' that exists in the report.
    ''' </summary>
    Public Sub SetCondition(ByVal thisReportClass As ReportDocument, ByVal titleName As String, ByVal ValueString As String)
        thisReportClass.DataDefinition.FormulaFields(titleName).Text = "ToText('" & Replace(ValueString, "'", "''") & "')"
    End Sub
    ''' <summary>
    ''' This overload uses the Report property, which loads the .rpt file on first use.
    ''' </summary>
    Public Sub SetCondition(ByVal titleName As String, ByVal ValueString As String)
        SetCondition(Report, titleName, ValueString)
    End Sub

    ''' <summary>
    ''' The items are rebuilt on every request. PreRender relies on their order: Query 0, Print 1,
    ''' Export 2, First 3, Pre 4, Next 5, Last 6, Go 7, and the Go text box 8. During Init,
    ''' ViewState has not been loaded yet and Load has not fetched rights, so the enabled flags
    ''' passed here are not final.
    ''' </summary>
    Private Sub iReportToolBar_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        mItems.Clear()
        mItems.Add(ButtonClass.GetImageButton(Me, "Query", Utility.iMessage.GetString("btn_Query"), IsQuery, False, True))
        mItems.Add(ButtonClass.GetImageButton(Me, "Print", Utility.iMessage.GetString("btn_Print"), IsPrint, False, True))
        Dim l_export As iToolBarItem
        l_export = ButtonClass.GetImageButton(Me, "Export", Utility.iMessage.GetString("btn_Export"), IsExport, False, True)
        l_export.ItemType = ToolBarItemType.DropDown
        Dim item As New iToolBarDropDownItem("PDF", True)
        l_export.DropDownItems.Add(item)
        item = New iToolBarDropDownItem("Excel", True)
        l_export.DropDownItems.Add(item)
        item = New iToolBarDropDownItem("Word", True)
        l_export.DropDownItems.Add(item)
        mItems.Add(l_export)
        mItems.Add(ButtonClass.GetImageButton(Me, "First", Utility.iMessage.GetString("btn_First"), IsQuery, False, True))
        mItems.Add(ButtonClass.GetImageButton(Me, "Pre", Utility.iMessage.GetString("btn_Pre"), IsQuery, False, True))
        mItems.Add(ButtonClass.GetImageButton(Me, "Next", Utility.iMessage.GetString("btn_Next"), IsQuery, False, True))
        mItems.Add(ButtonClass.GetImageButton(Me, "Last", Utility.iMessage.GetString("btn_Last"), IsQuery, False, True))
        mItems.Add(ButtonClass.GetImageButton(Me, "Go", Utility.iMessage.GetString("btn_Go"), IsQuery, False, True))
        ' This text box has no name key, so PreRender reaches it by index 8. Its posted value is
        ' read in BtnClick under ClientID_GoText.
        Dim l_gosearch As New iToolBarItem
        l_gosearch.ItemType = ToolBarItemType.TextBox
        l_gosearch.Width = New System.Web.UI.WebControls.Unit(20)
        l_gosearch.Enabled = IsQuery
        l_gosearch.Tag = "GoText"
        mItems.Add(l_gosearch)
        mItems.Add(ButtonClass.GetImageButton(Me, "Help", Utility.iMessage.GetString("btn_Help"), True, False, True))
        mItems.Add(ButtonClass.GetImageButton(Me, "Close", Utility.iMessage.GetString("btn_Close"), True, False, True))
        ' When the RenderMode parameter is missing, QueryString returns Nothing and ToLower
        ' throws. The Catch then falls back to Report.
        Try
            If HttpContext.Current.Request.QueryString("RenderMode").ToLower = "export" Then
                RenderMode = iRenderMode.Export
            ElseIf HttpContext.Current.Request.QueryString("RenderMode").ToLower = "link" Then
                RenderMode = iRenderMode.Link

            ElseIf HttpContext.Current.Request.QueryString("RenderMode").ToLower = "print" Then
                RenderMode = iRenderMode.Print
            ElseIf HttpContext.Current.Request.QueryString("RenderMode").ToLower = "easyui" Then
                RenderMode = iRenderMode.EasyUI
            Else
                RenderMode = iRenderMode.Report
            End If
        Catch ex As Exception
            RenderMode = iRenderMode.Report
        End Try

    End Sub

    ''' <summary>
    ''' This runs after Load has applied ButtonsRight, so the enabled states set here are the ones
    ''' the page renders.
    ''' </summary>
    Private Sub iReportToolBar_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Me.mItems("Query").Enabled = IsQuery
        Me.mItems("First").Enabled = IsQuery
        Me.mItems("Pre").Enabled = IsQuery
        Me.mItems("Next").Enabled = IsQuery
        Me.mItems("Last").Enabled = IsQuery
        Me.mItems("Go").Enabled = IsQuery
        ' Index 8 is the Go text box, which follows the same rule as the paging buttons.
        Me.mItems(8).Enabled = IsQuery
        Me.mItems("Print").Enabled = IsPrint
        Me.mItems("Export").Enabled = IsExport
    End Sub
    Private Sub ToolBarCR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A postback whose target is the viewer, or its inner control ReportViewerID$ctl02$ctl03,
        ' is treated as Print so the report is bound again. The client Print branch posts back to
        ' that same target. The posted tag is then saved for PreButtonID, and Tag is cleared.
        If Page.IsPostBack Then
            If (HttpContext.Current.Request("__EVENTTARGET") = ReportViewerID + "$ctl02$ctl03") Or (HttpContext.Current.Request("__EVENTTARGET") = ReportViewerID) Then
                RaisePostBackEvent("Print")
            End If
            ViewState("_ButtonID") = Me.Tag
            Me.Tag = ""
        End If
        ' Click holds the name of the generated client function ClientID_Click(Tag), which the
        ' toolbar buttons call.
        Click = Me.ClientID + "_Click"
        Dim l_script As String = ""
        l_script += "function " + Me.ClientID + "_Click(Tag)" + vbCrLf
        l_script += "{ " + vbCrLf
        l_script += "    if(Tag=='Query')" + vbCrLf
        l_script += "    { " + vbCrLf
        l_script += "        if(BelnerenScript.WebControls.OnSubmit())" + vbCrLf
        l_script += "        { " + vbCrLf
        l_script += "            " + Page.ClientScript.GetPostBackEventReference(Me, "Query") + vbCrLf
        l_script += "        } " + vbCrLf
        l_script += "    } " + vbCrLf
        ' These tags post back to this control with the tag as the event argument, which is the
        ' same thing the Query branch's GetPostBackEventReference call produces. Both branches
        ' post only when BelnerenScript.WebControls.OnSubmit returns true.
        l_script += "    if(Tag=='PDF' || Tag=='Excel' || Tag=='Word' || Tag=='First' || Tag=='Pre' || Tag=='Next' || Tag=='Last' || Tag=='Go')" + vbCrLf
        l_script += "    { " + vbCrLf
        l_script += "        if(BelnerenScript.WebControls.OnSubmit())" + vbCrLf
        l_script += "        { " + vbCrLf
        l_script += "            __doPostBack('" + Me.UniqueID + "',Tag)" + vbCrLf
        l_script += "        } " + vbCrLf
        l_script += "    } " + vbCrLf
        l_script += "    if(Tag=='Print')" + vbCrLf
        l_script += "    { " + vbCrLf
        l_script += "         __doPostBack('" + ReportViewerID + "$ctl02$ctl03','');" + vbCrLf
        l_script += "    } " + vbCrLf
        l_script += "    if(Tag=='Close')" + vbCrLf
        l_script += "    { " + vbCrLf
        ' Close shuts the window when it is top-level. Otherwise it calls closeDiv on the top
        ' frame.
        l_script += "         if(top==window){window.close()}else{top.closeDiv()}" + vbCrLf
        l_script += "    } " + vbCrLf
        l_script += "    if(Tag=='Help')" + vbCrLf
        l_script += "    { " + vbCrLf
        l_script += "        var helpid='../help/help.aspx?pid=" + ProjectID + "&pgid=" + ProgramID + "'" + vbCrLf
        l_script += "        window.open(helpid,'new','fullscreen=0,width=800,height=600,top=50,left=50,directories=0,toolbar=0,location=0,status=0,menubar=0,scrollbars=1,history=0,resizable=yes','nomenu')" + vbCrLf
        l_script += "    } " + vbCrLf

        l_script += "}" + vbCrLf
        ' The key includes ClientID, so several toolbars on one page each get their own function.
        Page.ClientScript.RegisterStartupScript(GetType(System.String), Me.ClientID + "_ButtonScript", l_script, True)
        Page.ClientScript.RegisterClientScriptInclude("PageJS", "../Common/Page.js")
        Page.ClientScript.RegisterClientScriptInclude("ToolJS", "../Common/Tool.js")
        ' Rights are fetched on each non-design load when ProgramID is set. They are assigned
        ' through ButtonsRight, so the three flags reach ViewState before PreRender.
        If Not Me.DesignMode And ProgramID <> "" Then
            UserID = Belneren.Web.Business.Business.Userid
            ButtonsRight = Belneren.Web.Business.AccessRight.GetRightReport(ProgramID, UserID)
        End If
    End Sub
End Class

''' <summary>
''' ExportAction checks only for Excel and Word, and every other value produces a PDF.
''' </summary>
Public Enum ReportFormat As Integer
    Excel = 0
    Word = 1
    PDF = 2
End Enum
