Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.HtmlControls
Imports System.Data.SqlClient
Partial Class gen010102
    Inherits System.Web.UI.Page

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' On first load only, fills the database name and backup folder from app settings and falls
    ''' back to c:\ when no folder is configured; postbacks keep whatever the user typed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            dbName.Text = System.Configuration.ConfigurationManager.AppSettings("dbname")
            backupPath.Text = System.Configuration.ConfigurationManager.AppSettings("backuppath")
            If backupPath.Text = "" Then
                backupPath.Text = "c:\"
            End If
           
        End If
    End Sub

    Private Sub btnBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp.Click
        Dim db As BaseDataProvider = DbSelector.GetDbClass()
        If backupPath.Text = "" Then
            backupPath.Text = "c:\"
        End If
        Dim sql As String
        ' For PostgreSQL the backup runs pg_dump instead of a BACKUP statement, shows success or
        ' the error text in msg, and returns before the SQL branch.
        If DbSelector.DataBaseType = DbSelector.DBType.PgSql Then
            Try
                PgDump(backupPath.Text, dbName.Text)
                msg.Text = iMessage.GetString("Save_Success")
            Catch ex As Exception
                msg.Text = ex.Message
            End Try
            Exit Sub
        End If

        Try
            ' Doubling ] keeps the name inside its bracketed identifier, and doubling ' keeps both
            ' parts inside the string literal; WITH INIT overwrites an existing file, so folder
            ' c:\bk and name Shop always give c:\bk\Shop.bak.
            sql = "BACKUP DATABASE [" & dbName.Text.Replace("]", "]]") & "] to  DISK ='" & backupPath.Text.Replace("'", "''") & "\" & dbName.Text.Replace("'", "''") & ".bak' with init"
            db.ExecuteSQL(sql)
            msg.Text = iMessage.GetString("Save_Success")
        Catch ex As Exception
            ' Shows the SqlException's message when the provider wrapped one as the inner
            ' exception, otherwise the outer message.
            Dim sqlE As SqlException = TryCast(ex.InnerException, SqlException)
            If sqlE IsNot Nothing Then msg.Text = sqlE.Message Else msg.Text = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' pgsql: pg_dump writes the database of the ConnectString (dbname, else the connection's own) to
    ''' folder/dbname.bak; a relative folder lies below the site.
    ''' </summary>
    Private Sub PgDump(ByVal folder As String, ByVal dbname As String)
        Dim cs As New System.Data.Common.DbConnectionStringBuilder
        cs.ConnectionString = System.Configuration.ConfigurationManager.AppSettings("ConnectString")
        If dbname = "" Then dbname = Setting(cs, "Database")
        ' Path.Combine returns folder as is when it is rooted, so c:\ stays put while a relative
        ' folder lands under the site root; CreateDirectory leaves an existing folder alone.
        folder = System.IO.Path.Combine(Request.PhysicalApplicationPath, folder)
        System.IO.Directory.CreateDirectory(folder)
        Dim ps As New System.Diagnostics.ProcessStartInfo("pg_dump")
        ' Every value is quoted, and Setting yields "" for an absent key, so a connection string
        ' without Port produces -p "".
        ps.Arguments = "-h """ & Setting(cs, "Server", "Host") & """ -p """ & Setting(cs, "Port") & """ -U """ & Setting(cs, "User Id", "Username") & _
                       """ -f """ & System.IO.Path.Combine(folder, dbname & ".bak") & """ """ & dbname & """"
        ' The password reaches pg_dump through PGPASSWORD rather than the argument list.
        ps.EnvironmentVariables("PGPASSWORD") = Setting(cs, "Password")
        ps.UseShellExecute = False
        ps.RedirectStandardError = True
        Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(ps)
            ' Standard error is read to the end before WaitForExit so a full pipe cannot stall the
            ' child; a nonzero exit rethrows that text for btnBackUp_Click to show.
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception(err)
        End Using
    End Sub

    ''' <summary>
    ''' Tries each alias in order and returns the first one present, or "" when none is.
    ''' </summary>
    Private Shared Function Setting(ByVal cs As System.Data.Common.DbConnectionStringBuilder, ByVal ParamArray names() As String) As String
        For Each name As String In names
            If cs.ContainsKey(name) Then Return CStr(cs(name))
        Next
        Return ""
    End Function
End Class
