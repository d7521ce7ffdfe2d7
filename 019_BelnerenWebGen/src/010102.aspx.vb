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

        Try
            sql = "BACKUP DATABASE [" & dbName.Text.Replace("]", "]]") & "] to  DISK ='" & backupPath.Text.Replace("'", "''") & "\" & dbName.Text.Replace("'", "''") & ".bak' with init"
            db.ExecuteSQL(sql)
            msg.Text = iMessage.GetString("Save_Success")
        Catch ex As Exception
            Dim sqlE As SqlException = ex.InnerException
            msg.Text = sqlE.Message
        End Try

    End Sub
End Class
