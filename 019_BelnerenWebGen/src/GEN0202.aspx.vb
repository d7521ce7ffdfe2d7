' Builds a documentation report of application models. On the first request it localizes the grid
' headers and fills a process drop-down. Picking a process lists that process's models in
' apmodelGrid and empties the report. Export runs QueryAction, which builds one header row per
' model whose pgid was posted in the "pgid" request value. It binds those rows to DataRportHeader,
' whose ItemDataBound handler fills each item's nested DataRportBody with that model's fields, and
' the filled repeater is then written out as Excel.
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess

Public Class GEN0202
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column 0 keeps its markup header; only columns 1 to 3 get localized text.
        apmodelGrid.Columns(1).HeaderText = iMessage.GetString("GEN01Process_PID")
        apmodelGrid.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_pgname")
        apmodelGrid.Columns(3).HeaderText = iMessage.GetString("GEN01MODELG_PGID")
        apmodelGrid.Attributes("bordercolor") = "#666666"
        ' The export button settings and the drop-down list are set only on the first request, not
        ' on postbacks.
        If Not Page.IsPostBack Then
            btn.DataSchema = "GEN0202"
            btn.UserID = Belneren.Web.Business.Business.Userid

            btn.IsQuery = False
            btn.IsExecute = False

            ' Excludes the three listed process ids and orders the rest by porder.
            Me.pid.DataBind(iXmlProvider.GetDataView("approcess" _
                            , "pid<>'DEMO' and pid<>'pop' and pid<>'gen'" _
                            , "porder "), True, iItemType.ItemIsString)
        End If
    End Sub

    Private Sub QueryAction()
        ''''''--------- 第一层次数据描述表 Begin
        Dim datatable1 As DataTable = New DataTable("apmodel")
        Dim key1(0) As DataColumn
        Dim dataColumn1 As DataColumn = New DataColumn("pgid", Type.GetType("System.String"))
        datatable1.Columns.Add(dataColumn1)
        datatable1.Columns.Add(New DataColumn("name", Type.GetType("System.String")))
        datatable1.Columns.Add(New DataColumn("pid", Type.GetType("System.String")))
        datatable1.Columns.Add(New DataColumn("pname", Type.GetType("System.String")))
        datatable1.Columns.Add(New DataColumn("pgmemo", Type.GetType("System.String")))
        datatable1.Columns.Add(New DataColumn("TableName", Type.GetType("System.String")))
        datatable1.Columns.Add(New DataColumn("codept", Type.GetType("System.String")))
        datatable1.Columns.Add(New DataColumn("custname", Type.GetType("System.String")))

        ''主鍵設定
        key1(0) = dataColumn1
        ' With pgid as the primary key, adding a second row with the same pgid would throw.
        datatable1.PrimaryKey = key1
        ''''''-------------------------------------- end

        ''''''------  第一層次數據 Begin
        Dim sFilter As String = ""
        Dim gid As String
        ' Builds an OR filter from the comma-separated ids, with quotes doubled: "A,B" gives
        ' "pgid='A' or pgid='B' or ". Trimming 3 characters then leaves "pgid='A' or pgid='B' ".
        ' An absent value splits to one empty string, giving "pgid=''".
        For Each gid In Split(Request("pgid"), ",")
            sFilter = sFilter & "pgid='" & Replace(gid, "'", "''") & "' or "
        Next
        If sFilter <> "" Then
            sFilter = Microsoft.VisualBasic.Left(sFilter, Microsoft.VisualBasic.Len(sFilter) - 3)
        End If
        Dim datarows As DataRow() = iXmlProvider.SelectRecords("apmodel", sFilter)
        Dim modelRow As DataRow
        For Each modelRow In datarows
            Dim datarow1 As DataRow = datatable1.NewRow
            datarow1("custname") = iMessage.GetString("MainMenu_Title")
            datarow1("pgid") = modelRow("pgid")
            datarow1("name") = modelRow("name")
            datarow1("pid") = modelRow("pid")
            ' The process name comes from the approcess record keyed by the model's pid.
            datarow1("pname") = iXmlProvider.SelectSingleRecord("approcess", modelRow("pid"))("name")

            Dim playmemo As String = ""
            If Not IsDBNull(modelRow("playmemo")) Then
                playmemo = modelRow("playmemo")
                If playmemo <> "" Then
                    ' Line breaks and spaces are turned into HTML so the memo keeps its layout
                    ' when rendered. A null or empty memo leaves pgmemo as DBNull.
                    datarow1("pgmemo") = Replace(Replace(Replace(playmemo, vbCr, "<br />"), vbLf, "&nbsp;"), " ", "&nbsp;")
                End If
            End If

            Dim TableName As String = ""
            Dim gdatarow As DataRow
            For Each gdatarow In ModularService.GetApChildren(modelRow("pgid"))
                ' Child groups of form type "g" or "bg" add no table name. For example, two other
                ' children give "T1,T2," before the trailing comma is cut at the next If.
                If gdatarow("formtype") <> "g" And gdatarow("formtype") <> "bg" Then
                    TableName = TableName & (ModularService.GetTableName(gdatarow("gid")) & ",")
                End If
            Next
            If TableName <> "" Then
                TableName = Microsoft.VisualBasic.Left(TableName, Microsoft.VisualBasic.Len(TableName) - 1)
            End If
            datarow1("TableName") = TableName

            ' The message key is the prefix plus the raw codept value, e.g. codept "1" looks up
            ' "GEN01Model_codept1".
            Dim codept As String = iMessage.GetString("GEN01Model_codept" & modelRow("codept").ToString())
            ' DataTable column lookup is case-insensitive here, so "CodePT" writes the "codept"
            ' column.
            datarow1("CodePT") = codept


            datatable1.Rows.Add(datarow1)
        Next
        ''''''------ end

        DataRportHeader.DataSource = datatable1
        DataRportHeader.DataBind()
        ' The repeater items are already created by DataBind, so the table can be disposed.
        datatable1.Dispose()
    End Sub

    ''' <summary>
    ''' Runs once per header item and builds that model's field list for its nested repeater.
    ''' </summary>
    Private Sub DataRportHeader_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles DataRportHeader.ItemDataBound
        Dim DataRportBody As Repeater = e.Item.FindControl("DataRportBody")
        Dim DataTable As DataTable = New DataTable("apfield")
        Dim keyColumn As DataColumn = New DataColumn("pgid", Type.GetType("System.String"))
        DataTable.Columns.Add(keyColumn)
        DataTable.Columns.Add(New DataColumn("fid", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("fname", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("memo", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("porder", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("allownull", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("isdisable", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("autopb", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("fieldtype", Type.GetType("System.String")))
        DataTable.Columns.Add(New DataColumn("codeft", Type.GetType("System.String")))

        Dim filter As String = "pgid='" & e.Item.DataItem("pgid") & "'"

        ' Groups are read in descending gid order, so their fields appear in that order.
        Dim datarows As DataRow() = iXmlProvider.SelectRecords("apmodelg", filter, "gid desc")
        Dim groupRow As DataRow
        For Each groupRow In datarows
            ' And binds tighter than Or, so ordinary groups always qualify. "bg" groups qualify
            ' only on DoubleLeftRight_D pages, and "g" groups only on SingleEditGrid pages.
            If groupRow("formtype") <> "bg" And groupRow("formtype") <> "g" Or _
               (ModularService.ReturnPageType(groupRow("pgid"), "") = PageType.DoubleLeftRight_D And groupRow("formtype") = "bg") Or _
               (ModularService.ReturnPageType(groupRow("pgid"), "") = PageType.SingleEditGrid And groupRow("formtype") = "g") Then
                Dim fieldView As DataView = iXmlProvider.GetDataView("apfield", "gid='" & groupRow("gid") & "'")
                Dim tdatarows As DataRowView
                For Each tdatarows In fieldView
                    Dim datarow1 As DataRow = DataTable.NewRow
                    datarow1("pgid") = tdatarows("pgid")
                    datarow1("fid") = tdatarows("fid")
                    datarow1("fname") = tdatarows("fname")
                    datarow1("porder") = tdatarows("porder")
                    datarow1("allownull") = tdatarows("allownull")
                    datarow1("isdisable") = tdatarows("isdisable")
                    datarow1("autopb") = tdatarows("autopb")
                    datarow1("fieldtype") = tdatarows("fieldtype")
                    ' The stored control-type code is replaced by the display value mapped to it
                    ' in ReturnControlTypeNV.
                    datarow1("codeft") = ModularService.ReturnControlTypeNV()(tdatarows("codeft").ToString)

                    Dim memo As String = ""
                    If Not IsDBNull(tdatarows("memo")) Then
                        memo = tdatarows("memo")
                        If memo <> "" Then
                            ' Unlike the model memo, spaces are left as they are here; only CR and
                            ' LF are converted.
                            datarow1("memo") = Replace(Replace(memo, vbCr, "<br />"), vbLf, "&nbsp;")
                        End If
                    End If

                    DataTable.Rows.Add(datarow1)
                Next
                fieldView.Dispose()
            End If
        Next
        DataRportBody.DataSource = DataTable
        DataRportBody.DataBind()
        DataTable.Dispose()
    End Sub

    Private Sub InitializeComponent()
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim sfilter As String
        ' No selection lists every model, sorted by pid and then porder.
        If pid.iValue = "" Then
            sfilter = ""
        Else
            sfilter = "pid='" & Replace(pid.iValue, "'", "''") & "'"
        End If
        Dim dv As DataView = iXmlProvider.GetDataView("apmodel", sfilter, "pid,porder asc")

        apmodelGrid.DataSource = dv
        apmodelGrid.DataBind()

        ' Rebinding to Nothing empties the report, so a previous export's output is not left next
        ' to the new grid.
        DataRportHeader.DataSource = Nothing
        DataRportHeader.DataBind()
    End Sub

    Private Sub ExportBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBtn.Click
        ' The report must be rebuilt first; the export happens only if at least one model matched.
        QueryAction()
        If DataRportHeader.Items.Count > 0 Then
            ExportData.ExportToData(DataRportHeader, "AP", ExportFormat.Excel)
        End If
    End Sub
End Class
