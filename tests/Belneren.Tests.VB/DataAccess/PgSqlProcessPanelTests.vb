Imports System.Collections.Specialized
Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Xunit

Namespace DataAccess
    ''' <summary>
    ''' The PostgreSQL data process on a panel of the framework's own controls, as the master form
    ''' toolbar hands it its DataContainer: gid INC010106f (014, table incrpth, key compid + hid).
    ''' Like Toolbar.ToolbarSite it runs in a hosted application, because under Mono System.Web read
    ''' outside one returns no settings. Each call is one signed-in request, logged in through
    ''' LoginUser.Login.
    ''' </summary>
    Public Class PgSqlProcessPanelTests

        Private Shared _Worker As PanelWorker

        Private Shared ReadOnly Property Worker() As PanelWorker
            Get
                If _Worker Is Nothing Then
                    Dim bin As String = Path.GetDirectoryName(New Uri(GetType(PanelWorker).Assembly.CodeBase).LocalPath)
                    _Worker = CType(ApplicationHost.CreateApplicationHost(GetType(PanelWorker), "/", Path.GetDirectoryName(bin)), PanelWorker)
                    ' the seeded administrator (028 seed.sql)
                    If Not _Worker.Login("admin", "admin") Then Throw New InvalidOperationException("admin could not log in")
                End If
                Return _Worker
            End Get
        End Property

        <Fact>
        Public Sub PanelInsertQueryUpdateDelete()
            Dim hid As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim row As String = " from incrpth where compid='01' and hid='" & hid & "'"

            ' keys returned under PostgreSQL's lower-case names, key controls read-only after the save
            Assert.Equal("01|" & hid & "|True|True", Worker.Insert(hid, "first", "12"))
            Assert.Equal("first|12", Worker.Scalar("select memo1||'|'||rownum" & row))

            Assert.Equal("first|12|True", Worker.Query(hid))

            Worker.Update(hid, "second", "30")
            Assert.Equal("second|30", Worker.Scalar("select memo1||'|'||rownum" & row))

            Worker.Delete(hid)
            Assert.Equal("0", Worker.Scalar("select count(*)" & row))
        End Sub

        ' DB_Behavior "bi": the gid's apmodelg.addcondition runs before the insert, with @@memo1#r@@
        ' taken from the panel; a result "0" stops the save and nothing is written.
        <Fact>
        Public Sub AddConditionStopsTheInsert()
            Dim hid As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim condition As String = "select case when '@@memo1#r@@'='blocked' then '0' else '1' end"
            Assert.Equal("不符合新增條件,不能新增!", Worker.InsertUnderAddCondition(condition, hid, "blocked"))
            Assert.Equal("0", Worker.Scalar("select count(*) from incrpth where compid='01' and hid='" & hid & "'"))
        End Sub

    End Class

    ''' <summary>
    ''' Runs the data process inside the hosted application. The panel's controls carry mixed-case
    ''' IDs, and PostgreSQL gives the columns in lower case.
    ''' </summary>
    Public Class PanelWorker
        Inherits MarshalByRefObject

        Private Const Gid As String = "INC010106f"
        Private _Ticket As System.Web.Security.FormsAuthenticationTicket

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        Public Function Login(ByVal user As String, ByVal password As String) As Boolean
            Dim context As New HttpContext(New SimpleWorkerRequest("Login.aspx", "", New StringWriter))
            HttpContext.Current = context
            Try
                If Not Belneren.Web.Business.LoginUser.Login(user, password, "zh-tw", False) Then Return False
                _Ticket = System.Web.Security.FormsAuthentication.Decrypt(context.Response.Cookies(System.Web.Security.FormsAuthentication.FormsCookieName).Value)
                Return True
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        ''' <summary>
        ''' A signed-in request, as FormsAuthenticationModule makes it from the login cookie.
        ''' </summary>
        Private Sub BeginRequest()
            HttpContext.Current = New HttpContext(New SimpleWorkerRequest("INC010106f.aspx", "", New StringWriter))
            HttpContext.Current.User = New System.Security.Principal.GenericPrincipal(New System.Web.Security.FormsIdentity(_Ticket), New String() {})
        End Sub

        Private Shared Function NewPanel(ByVal hid As String) As iPanel
            Dim panel As New iPanel
            For Each id As String In New String() {"CompID", "HID", "PageSize", "RowNum", "Memo1"}
                Dim box As New iTextBox
                box.ID = id
                panel.Controls.Add(box)
            Next
            Box(panel, "CompID").iValue = "01"
            Box(panel, "HID").iValue = hid
            Return panel
        End Function

        Private Shared Function Box(ByVal panel As iPanel, ByVal id As String) As iTextBox
            For Each ctl As System.Web.UI.Control In panel.Controls
                If ctl.ID = id Then Return ctl
            Next
            Return Nothing
        End Function

        Public Function Insert(ByVal hid As String, ByVal memo1 As String, ByVal rownum As String) As String
            BeginRequest()
            Try
                Dim panel As iPanel = NewPanel(hid)
                Box(panel, "PageSize").iValue = "A4"
                Box(panel, "RowNum").iValue = rownum
                Box(panel, "Memo1").iValue = memo1
                Dim keys As NameValueCollection = DbSelector.GetDbProcess().db_Insert(panel, Gid)
                Return keys("compid") & "|" & keys("hid") & "|" & Box(panel, "CompID").ReadOnly & "|" & Box(panel, "HID").ReadOnly
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Inserts with the gid's addcondition set in the loaded metadata, then puts it back. Returns
        ''' the message the save stopped with, or "" when it went through.
        ''' </summary>
        Public Function InsertUnderAddCondition(ByVal condition As String, ByVal hid As String, ByVal memo1 As String) As String
            BeginRequest()
            Dim model As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(Gid), Gid)
            model("addcondition") = condition
            Try
                Dim panel As iPanel = NewPanel(hid)
                Box(panel, "Memo1").iValue = memo1
                DbSelector.GetDbProcess().db_Insert(panel, Gid)
                Return ""
            Catch ex As Belneren.Web.oException
                Return ex.InnerException.Message
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                model("addcondition") = DBNull.Value
                model.AcceptChanges()
                HttpContext.Current = Nothing
            End Try
        End Function

        Public Function Query(ByVal hid As String) As String
            BeginRequest()
            Try
                Dim panel As New iPanel
                For Each id As String In New String() {"CompID", "HID", "RowNum", "Memo1"}
                    Dim b As New iTextBox
                    b.ID = id
                    panel.Controls.Add(b)
                Next
                Dim keys As New NameValueCollection
                keys.Add("compid", "01")
                keys.Add("hid", hid)
                DbSelector.GetDbProcess().db_Query(panel, Gid, keys)
                Return Box(panel, "Memo1").iValue & "|" & Box(panel, "RowNum").iValue & "|" & Box(panel, "HID").ReadOnly
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        Public Sub Update(ByVal hid As String, ByVal memo1 As String, ByVal rownum As String)
            BeginRequest()
            Try
                Dim panel As iPanel = NewPanel(hid)
                Box(panel, "PageSize").iValue = "A4"
                Box(panel, "RowNum").iValue = rownum
                Box(panel, "Memo1").iValue = memo1
                DbSelector.GetDbProcess().db_Update(panel, Gid)
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Sub

        Public Sub Delete(ByVal hid As String)
            BeginRequest()
            Try
                DbSelector.GetDbProcess().db_Delete(NewPanel(hid), Gid)
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Sub

        Public Function Scalar(ByVal sql As String) As String
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Return Convert.ToString(db.ExecuteScalar(sql))
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                db.Dispose()
            End Try
        End Function
    End Class
End Namespace
