Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports System.Web.UI
Imports Microsoft.VisualBasic.FileIO
Imports System.Configuration

''' <summary>
''' Page that lists the pages of a chosen process and generates source files for the ones picked, in
''' VB or C# depending on configuration.
''' </summary>
Public Class GenSource
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The Execute button's title is the first two characters of the localized "generate page"
        ' text, and it is set on every request, postbacks included.
        Me.btn.mItems("Execute").Title = Left(iMessage.GetString("GEN01Model_GeneratePage"), 2)
        If Not IsPostBack Then
            '=============權限控制=======================
            Me.btn.DataSchema = "GenSource"
            ' Toolbar permissions are resolved from the DataSchema and UserID set here, and the
            ' flags only need setting on the first load.
            Me.btn.UserID = Belneren.Web.Business.Business.Userid
            Me.btn.IsQuery = True
            Me.btn.IsExecute = True
            'grid欄位title顯示
            Me.apmodelGrid.Columns(1).HeaderText = iMessage.GetString("GEN01MODELG_PGID")
            Me.apmodelGrid.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_pgname")
            Me.apmodelGrid.Columns(3).HeaderText = iMessage.GetString("GEN01Model_codept")
            '=============權限控制完成=========================
            Me.pid.DataBind(iXmlProvider.GetDataView("approcess", "pid<>'DEMO' and pid<>'pop' and pid<>'gen'", "porder "), True, iItemType.ItemIsString)
        End If
        Dim ml As New BelnerenLicense.iLicenseReader
        ' This runs on every request after the first-load block. When the license's main version
        ' is anything other than DEMO, it switches Query and Execute off and locks the process
        ' dropdown, overriding the flags set above.
        If ml.ProductVersionMain() <> BelnerenLicense.iModelVersion.DEMO Then
            Me.btn.IsQuery = False
            Me.btn.IsExecute = False
            Me.pid.Enabled = False

        End If
    End Sub


#Region "批次工具列"
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
        ' Query rebinds the page grid for the selected process; Run generates source for the pages
        ' named in the posted "pgid" value.
        Select Case btn.ButtonID
            Case iButtonID.Query
                BindPgid()
            Case iButtonID.Run
                GenerateSource()
        End Select
    End Sub
#End Region

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        BindPgid()
    End Sub
    Private Sub BindPgid()
        Dim drModels As DataRow()
        ' Pages with codept 04 or 12 are left out, and the rest are ordered by porder.
        drModels = iXmlProvider.SelectRecords("apmodel", "pid='" & pid.iValue & "' and codept<>'04' and codept<>'12'", "porder asc")
        Dim dtPg As New DataTable("ap")
        dtPg.Columns.Add(New DataColumn("pgid", GetType(String)))
        dtPg.Columns.Add(New DataColumn("name", GetType(String)))
        dtPg.Columns.Add(New DataColumn("codept", GetType(String)))
        Dim r As DataRow
        For Each dr As DataRow In drModels
            r = dtPg.NewRow
            r("pgid") = dr("pgid")
            r("name") = dr("name")
            ' The type column shows a localized label whose key is the prefix plus the raw code,
            ' e.g. codept "01" looks up "GEN01Model_codept01".
            r("codept") = iMessage.GetString("GEN01Model_codept" + dr("codept").ToString)
            dtPg.Rows.Add(r)
        Next
        Me.apmodelGrid.DataSource = dtPg
        Me.apmodelGrid.DataBind()

        dtPg.Dispose()
    End Sub

    Private Sub GenerateSource()
        Dim pgroupid As String
        Dim GenerateCode As GenerateCode
        Dim msg As String
        ' A "UseLanguage" value of "vb", in any letter case, selects the VB generator; any other
        ' value selects the C# generator.
        If System.Configuration.ConfigurationManager.AppSettings("UseLanguage").ToLower() = "vb" Then
            GenerateCode = New GenerateCode
            ' The posted "pgid" is a comma-separated list, and empty pieces are skipped, so
            ' "A01,,B02," generates A01 and B02.
            For Each section As String In Split(Request("pgid"), ",")
                If section <> "" Then
                    Dim drs As DataRow()
                    Dim rule As String = "pgid='" & section & "'"
                    drs = iXmlProvider.SelectRecords("apmodelg", rule, "gid asc")
                    For Each dr As DataRow In drs
                        pgroupid = CStr(dr("gid"))
                    Next
                    ' The generator is given the physical path of the folder one level above this
                    ' page.
                    GenerateCode.ServerMapPath = Server.MapPath("..\")
                    ' Each page is generated from the selected process id, the page id, its page
                    ' type from ModularService, and the current user.
                    msg = GenerateCode.GeneratePage(pid.iValue, section, ModularService.GetPageType(section), Belneren.Web.Business.Business.Userid)
                End If
            Next
            ' The message box shows the msg value as it stands once every id has been processed.
            btn.MsgBox(msg)

        Else
            Dim GenerateCodeCSharp As GenerateCodeCSharp
            GenerateCodeCSharp = New GenerateCodeCSharp
            For Each section As String In Split(Request("pgid"), ",")
                If section <> "" Then
                    Dim drs As DataRow()
                    Dim rule As String = "pgid='" & section & "'"
                    drs = iXmlProvider.SelectRecords("apmodelg", rule, "gid asc")
                    For Each dr As DataRow In drs
                        pgroupid = CStr(dr("gid"))
                    Next
                    ' Same as the VB branch: the generator is given the physical parent folder
                    ' before each page is generated.
                    GenerateCodeCSharp.ServerMapPath = Server.MapPath("..\")
                    msg = GenerateCodeCSharp.GeneratePage(pid.iValue, section, ModularService.GetPageType(section), Belneren.Web.Business.Business.Userid)
                End If
            Next
            btn.MsgBox(msg)
        End If
    End Sub

End Class
