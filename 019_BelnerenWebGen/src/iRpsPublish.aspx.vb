Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports System.Configuration
Imports System.Data.OleDb
Imports System.Net
Imports Belneren.Web.Gen.ReportService
Partial Class rpspublish
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields are refilled by Page_Load on every request; pname, project, reportpath and
    ''' constr are set only on postback, before any click handler reads them.
    ''' </summary>
    Private pname As String
    Private project As String
    Private reportpath As String
    Private constr As String
    Private rsurl As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim asr As New System.Configuration.AppSettingsReader
        Dim rs As New ReportService.ReportingService
        Dim rss As String = asr.GetValue("Reportserver", System.Type.GetType("System.String"))
        If rss.Trim <> "" Then
            ' The setting's last character is dropped before "/reportservice.asmx" is added, so a
            ' value ending in a slash yields exactly one separator.
            rs.Url = Left(rss, rss.Length - 1) & "/reportservice.asmx"
        Else
            rs.Url = "http://" & Request.UserHostName & "/reportserver/reportservice.asmx"
        End If
        rsurl = rs.Url
        ' Written on every load and read back into project on postback.
        Me.ViewState("Project") = asr.GetValue("project", System.Type.GetType("System.String"))
        Label1.Text = ""

        If Not IsPostBack Then
            ' Offers the subfolders of the parent folder as choices, with the folder name as value
            ' and its upper-case form as text.
            Dim dinfo As New DirectoryInfo(Server.MapPath("../"))
            For Each farray As DirectoryInfo In dinfo.GetDirectories()
                Dim li As New ListItem
                li.Value = farray.Name
                li.Text = farray.Name.ToUpper
                pid.Items.Add(li)
            Next
        Else
            pname = pid.iValue
            constr = asr.GetValue("ConnectString", System.Type.GetType("System.String"))
            project = ViewState("Project")
            If project <> "" Then
                ' With project "Sales" and pname "rpt1" this gives "Sales/rpt1", which
                ' CreateDataSource and PublishReport turn into the parent folder "/Sales/rpt1".
                reportpath = project & "/" & pname
            Else
                reportpath = pname
            End If
        End If

    End Sub
    Private Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim dt As DataTable = generatedbtable()
        Dim dv As DataView = dt.DefaultView
        ' Sorting ftype ascending puts "DataSource" rows before "Report" rows; ddate sorts
        ' correctly as text because the yyyy/MM/dd HH:mm:ss format orders lexically.
        dv.Sort = "ftype asc,ddate desc"
        IDataGrid1.DataSource = dv
        IDataGrid1.DataBind()
    End Sub
    ''' <summary>
    ''' If the selected folder under the application root does not exist, the table is returned
    ''' empty and the grid shows no rows.
    ''' </summary>
    Private Function generatedbtable() As DataTable
        Dim t As DataTable = New DataTable("tt")
        t.Columns.Add(New DataColumn("rps", System.Type.GetType("System.String")))
        t.Columns.Add(New DataColumn("ddate", System.Type.GetType("System.String")))
        t.Columns.Add(New DataColumn("ftype", System.Type.GetType("System.String")))
        Dim r As DataRow
        If Directory.Exists(Request.PhysicalApplicationPath & pid.iValue) Then
            Dim dinfo As New DirectoryInfo(Request.PhysicalApplicationPath & pid.iValue)
            ' The "*.rd*" pattern can match other extensions, so the exact-case check below keeps
            ' only ".rds" and ".rdl" files.
            For Each files As FileInfo In dinfo.GetFiles("*.rd*")
                If files.Extension = ".rds" Or files.Extension = ".rdl" Then
                    r = t.NewRow
                    r.Item("rps") = files.Name
                    r.Item("ddate") = files.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss")

                    If Right(files.Name, 3) = "rdl" Then
                        r.Item("ftype") = "Report"
                    ElseIf Right(files.Name, 3) = "rds" Then
                        r.Item("ftype") = "DataSource"
                    Else
                        r.Item("ftype") = files.Extension
                    End If
                    t.Rows.Add(r)
                End If
            Next
        End If
        Return t
    End Function
    ''' <summary>
    ''' Makes sure the folder "/project" (when a project is set) and then "/project/pname" exist on
    ''' the report server, then publishes each checked row by its type column.
    ''' </summary>
    Private Sub DeployBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeployBtn.Click
        Dim rs As New ReportingService()
        rs.Url = rsurl
        rs.Credentials = CredentialCache.DefaultCredentials
        Dim cis() As CatalogItem = Nothing
        Dim sc As ReportService.SearchCondition() = New ReportService.SearchCondition() {New ReportService.SearchCondition}
        sc(0).Condition = ReportService.ConditionEnum.Equals
        sc(0).ConditionSpecified = True
        sc(0).Name = "Name"
        sc(0).Value = pname
        If project <> "" Then
            sc(0).Value = project
            ' An empty result for the project name under the root means the folder is missing, so
            ' it is created before the child folder is looked up.
            cis = rs.FindItems("/", ReportService.BooleanOperatorEnum.And, sc)
            If cis.Length = 0 Then
                createfolder(project, "/")
            End If
        End If
        sc(0).Value = pname
        Try
            ' With no project this searches under "/" ; a failing call writes the exception to the
            ' response and stops the deployment before anything is published.
            cis = rs.FindItems("/" & project, ReportService.BooleanOperatorEnum.And, sc)
        Catch exp As Exception
            Response.Write(exp.ToString)
            Return
        End Try
        If cis.Length = 0 Then
            createfolder(pname, "/" & project)
        End If
        Dim I As Integer
        For I = 0 To Me.IDataGrid1.Items.Count - 1
            Dim item As System.Web.UI.WebControls.DataGridItem = IDataGrid1.Items(I)
            Dim s As CheckBox = CType(item.FindControl("rid"), CheckBox)
            If s.Checked Then
                ' Cell 1 holds the file name and cell 3 the type text set by generatedbtable, so
                ' the grid's column layout must match these indexes.
                If item.Cells(3).Text = "DataSource" Then
                    CreateDataSource(Replace(item.Cells(1).Text, ".rds", ""))
                ElseIf item.Cells(3).Text = "Report" Then
                    ' The definition file is read from the pname folder under the application
                    ' root, and the report is named after the file without ".rdl".
                    PublishReport(Replace(item.Cells(1).Text, ".rdl", ""), pname & "/" & item.Cells(1).Text)
                End If
            End If
        Next
        ' Reached only when every publish call returns without throwing.
        Label1.Text = "deploy succeed"
    End Sub
    ''' <summary>
    ''' Every folder created here gets the same fixed Department property.
    ''' </summary>
    Private Sub createfolder(ByVal foldname As String, ByVal parent As String)
        Dim pp As New ReportService.Property
        Dim p() As ReportService.Property
        pp.Name = "Department"
        pp.Value = "Finance"
        p = New ReportService.Property() {pp}
        Dim rs As New ReportingService()
        rs.Url = rsurl
        rs.Credentials = CredentialCache.DefaultCredentials
        rs.CreateFolder(foldname, parent, p)
    End Sub
    Sub CreateDataSource(ByVal DsName As String)
        ' Pass the location of the data source in the report server.
        Dim RS_Parent As String = "/" + reportpath
        ' Create the ReportingService object.
        Dim rs As New ReportingService
        rs.Url = rsurl
        ' Pass the NT credentials of the currently logged-on user to the Web service.
        rs.Credentials = System.Net.CredentialCache.DefaultCredentials
        ' Create the DataSourceDefinition object.
        ' CredentialRetrieval can be Integrated, Prompt, Store or None.
        ' When Prompt is used, Prompt property will be displayed to the user.
        ' When Store is used, UserName and Password will be stored in the report server.
        ' Integrated should be used if the report server should connect to
        ' the sql server with the logged in users credentials
        Dim Definition As New DataSourceDefinition
        With Definition
            .CredentialRetrieval = CredentialRetrievalEnum.Integrated
            ' The connection string comes from the ConnectString setting read in Page_Load on
            ' postback.
            .ConnectString = constr
            .Enabled = True
            .EnabledSpecified = True
            .Extension = "SQL"
            .ImpersonateUser = False
            .ImpersonateUserSpecified = True
            .Prompt = Nothing
            .WindowsCredentials = False
        End With
        ' True overwrites an existing data source of the same name in the reportpath folder.
        rs.CreateDataSource(DsName, RS_Parent, True, Definition, Nothing)
    End Sub
    Sub PublishReport(ByVal reportName As String, ByVal rppath As String)
        ' Create a new report server object.
        Dim rs As New ReportingService()
        rs.Url = rsurl
        ' Use default credentials.
        rs.Credentials = System.Net.CredentialCache.DefaultCredentials
        ' Set up the report server parameters.
        Dim par As String = "/" & reportpath
        ' Import the report to the report server.
        ' Open the file and translate the contents to a byte() that can be passed to CreateReport.
        Dim fs As FileStream = File.OpenRead(Request.PhysicalApplicationPath & rppath)
        ' The buffer is sized from the file length, so CInt limits this to files smaller than 2
        ' GB; a single Read call fills it.
        Dim b(CInt(fs.Length) - 1) As Byte
        fs.Read(b, 0, CInt(fs.Length))
        fs.Close()
        ' True replaces an existing report of the same name; no extra properties are passed.
        rs.CreateReport(reportName, par, True, b, Nothing)
    End Sub
End Class
