Imports System.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Public Class CrReportViewer
    Inherits System.Web.UI.Page

#Region " Web Form 設計工具產生的程式碼 "

    '該項呼叫為 Web Form 設計工具所need的。
    Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The gid query value picks the apmodelg record that btn_ToolBarClick reads for the
        ' timeout and the query text. These three assignments run on every request, postbacks
        ' included, so the toolbar handler always finds them set.
        btn.DataSchema = Request.QueryString.Item("gid")
        btn.ReportViewer = CRV
        btn.RequestValue = Request.QueryString
        ' Only the first load runs the report by itself, by setting Tag to "Query" and calling the
        ' handler directly. Later runs come through the ToolBarClick event.
        If Not IsPostBack Then
            btn.Tag = "Query"
            btn_ToolBarClick(sender, e)
        End If
    End Sub

#End Region

#Region "執行Function"

    Private Function GetRealSql(ByVal SqlString As String) As String
        GetRealSql = ""
        SqlString = SqlString.ToLower

        Dim ss() As String = SqlString.Split("@")
        For Each E As String In ss
            If E.IndexOf("#") > -1 Then
                Select Case E.Split("#")(1)
                    Case "r"
                        GetRealSql += Replace(btn.RequestValue(E.Split("#")(0)), "'", "''")
                    Case "s"
                        GetRealSql += HttpContext.Current.Session.Item(E.Split("#")(0))
                    Case "e"
                        Dim EV As String = btn.RequestValue(E.Split("#")(0))
                        If Trim(EV) = "" Then EV = "zzzzzzzzzzzzzzzzzzzzzzzzzzzzzzz"
                        GetRealSql += Replace(EV, "'", "''")
                End Select
            Else
                GetRealSql += E
            End If
        Next
    End Function

    Private Sub SetCondition(ByVal reportClass As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal titleName As String, ByVal ValueString As String)
        ' Sets the named formula field to a ToText call on a quoted literal, doubling single
        ' quotes, so O'B becomes ToText('O''B').
        reportClass.DataDefinition.FormulaFields.Item(titleName).Text = "ToText('" & Replace(ValueString, "'", "''") & "')"
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim DbProvider As BaseDataProvider
        Dim dr As DataRow
        Dim ds As New DataSet
        Dim dt, ct As DataTable
        Dim i, j As Int32
        Dim SqlString, TimeOut, TableName As String
        Dim RealSSql As String = ""
        SqlString = ""

        TableName = ""
        dr = iXmlProvider.SelectSingleRecord("apmodelg", btn.DataSchema)
        TimeOut = ""
        If Not dr Is Nothing Then
            ' The stored TimeOut is taken as minutes. An empty or missing value becomes 10, and
            ' the multiplication by 60 turns it into seconds, so 10 gives 600.
            TimeOut = CType(IIf(IsDBNull(dr.Item("TimeOut")), "", dr.Item("TimeOut")), String)
        End If
        If TimeOut = "" Then
            TimeOut = "10"
        End If
        TimeOut = CDec(TimeOut) * 60
        If Not dr Is Nothing Then
            SqlString = CType(IIf(IsDBNull(dr.Item("qryfilter")), "", dr.Item("qryfilter")), String)
        End If
        dr = Nothing
        If SqlString = "" Then
            btn.MsgBox(iMessage.GetString("NotSettingSql"))
            Exit Sub
        End If

        TableName = "table"
        DbProvider = DbSelector.GetDbClass
        Try

        'Create Talbe
        j = 0
        i = 0
        ' qryfilter alternates query text and table name, separated by ";". Blank pieces are
        ' skipped and do not advance i. Example: "select a from x;Head;select b from y;Lines"
        ' fills tables Head and Lines. A query with no name after it is never run.
        For Each S As String In SqlString.Split(";")
            If Trim(S) <> "" Then
                j += 1
                If i Mod 2 = 0 Then
                    '如果係Sql So
                    RealSSql = GetRealSql(S)
                Else
                    '如果係Table name
                    TableName = S
                    DbProvider.GetCommand.CommandTimeout = CType(TimeOut, Integer)
                    dt = DbProvider.GetDataTable(RealSSql)
                    dt.TableName = TableName
                    ct = New DataTable
                    ct = dt.Copy
                    ds.Tables.Add(ct)
                    ct.Dispose()
                    dt.Dispose()
                End If
                i += 1
            End If
        Next
        '==== Toolbar Event ======================

        CRV.Visible = True
        Dim objKey As String
        ' Every request key is tried as a formula field name. A key with no matching field throws
        ' and is ignored, so only fields that match get a value.
        For Each objKey In btn.RequestValue.Keys
            Try
                SetCondition(btn.Report, objKey, btn.RequestValue(objKey))
            Catch ex As Exception
            End Try
        Next
        Try
            ' The report title comes from the name of the program's ApModel record. Any failure
            ' leaves the title as it was.
            SetCondition(btn.Report, "CrReport_Title", CType(DataAccess.ModularService.GetApModel(btn.ProgramID).Item("name"), String))
        Catch ex As Exception
        End Try

        btn.DataSourceDataSet = ds
        btn.BtnClick()
        Finally
        ' Runs whether the loading succeeds or fails. The early Exit Sub for a missing query
        ' happens before a provider is obtained, so nothing is left to close there.
        DbProvider.Disconnect()
        DbProvider.Dispose()
        End Try


    End Sub


#End Region
End Class
