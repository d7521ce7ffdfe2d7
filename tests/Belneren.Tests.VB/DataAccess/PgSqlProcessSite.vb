Imports System.Collections.Specialized
Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls

Namespace DataAccess
    ''' <summary>
    ''' The hosted application the data process tests run in, set up the way Toolbar.ToolbarSite
    ''' does it. Under Mono, once a test process has used System.Web it reads no settings outside a
    ''' hosted application. The site is the test's site copy above its bin.
    ''' </summary>
    Public NotInheritable Class PgSqlProcessSite
        Private Shared _Worker As ProcessWorker

        Public Shared ReadOnly Property Worker() As ProcessWorker
            Get
                If _Worker Is Nothing Then
                    Dim bin As String = Path.GetDirectoryName(New Uri(GetType(ProcessWorker).Assembly.CodeBase).LocalPath)
                    _Worker = CType(ApplicationHost.CreateApplicationHost(GetType(ProcessWorker), "/", Path.GetDirectoryName(bin)), ProcessWorker)
                    ' the seeded administrator (028 seed.sql)
                    If Not _Worker.Login("admin", "admin") Then Throw New InvalidOperationException("admin could not log in")
                End If
                Return _Worker
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Runs the process that DbSelector.GetDbProcess() gives inside the hosted application. The
    ''' panel calls are signed-in requests on gid INC010106f (014, table incrpth, key compid + hid).
    ''' The panel's controls carry mixed-case IDs, and PostgreSQL gives the columns in lower case.
    ''' </summary>
    Public Class ProcessWorker
        Inherits MarshalByRefObject

        Private Const Gid As String = "INC010106f"
        Private _Ticket As System.Web.Security.FormsAuthenticationTicket

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Logs in through LoginUser.Login, as the login page does; later requests carry its ticket.
        ''' </summary>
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

        Private Shared Function NewPanel(ByVal hid As String, ByVal memo1 As String, ByVal rownum As String) As iPanel
            Dim panel As New iPanel
            For Each id As String In New String() {"CompID", "HID", "PageSize", "RowNum", "Memo1"}
                Dim box As New iTextBox
                box.ID = id
                panel.Controls.Add(box)
            Next
            Box(panel, "CompID").iValue = "01"
            Box(panel, "HID").iValue = hid
            Box(panel, "PageSize").iValue = "A4"
            Box(panel, "RowNum").iValue = rownum
            Box(panel, "Memo1").iValue = memo1
            Return panel
        End Function

        Private Shared Function Box(ByVal panel As iPanel, ByVal id As String) As iTextBox
            For Each ctl As System.Web.UI.Control In panel.Controls
                If ctl.ID = id Then Return ctl
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the returned keys and whether the key controls are read-only afterwards.
        ''' </summary>
        Public Function Insert(ByVal hid As String, ByVal memo1 As String, ByVal rownum As String) As String
            BeginRequest()
            Try
                Dim panel As iPanel = NewPanel(hid, memo1, rownum)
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
            Dim model As DataRow = Nothing
            Try
                model = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(Gid), Gid)
                model("addcondition") = condition
                DbSelector.GetDbProcess().db_Insert(NewPanel(hid, memo1, ""), Gid)
                Return ""
            Catch ex As Belneren.Web.oException
                Return ex.InnerException.Message
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                If model IsNot Nothing Then
                    model("addcondition") = DBNull.Value
                    model.AcceptChanges()
                End If
                HttpContext.Current = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Loads the record into an empty panel; returns Memo1, RowNum and whether HID is read-only.
        ''' </summary>
        Public Function Query(ByVal hid As String) As String
            BeginRequest()
            Try
                Dim panel As iPanel = NewPanel("", "", "")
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
                DbSelector.GetDbProcess().db_Update(NewPanel(hid, memo1, rownum), Gid)
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Sub

        Public Sub Delete(ByVal hid As String)
            BeginRequest()
            Try
                DbSelector.GetDbProcess().db_Delete(NewPanel(hid, "", ""), Gid)
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Sub

        Public Function ProcessTypeName() As String
            Return DbSelector.GetDbProcess().GetType().Name
        End Function

        ''' <summary>
        ''' One NV_* call: "insert", "update" (with where, its where overload) or "delete". Returns its
        ''' result, or for an oException "error|SQLSTATE|message".
        ''' </summary>
        Public Function NV(ByVal op As String, ByVal values As NameValueCollection, ByVal table As String, Optional ByVal where As NameValueCollection = Nothing) As String
            Try
                Dim db As BaseDataProcess = DbSelector.GetDbProcess()
                Select Case op
                    Case "insert"
                        Return db.NV_Insert(values, table).ToString
                    Case "update"
                        If where Is Nothing Then Return db.NV_Update(values, table).ToString
                        Return db.NV_Update(values, table, where).ToString
                    Case Else
                        Return db.NV_Delete(values, table).ToString
                End Select
            Catch ex As Belneren.Web.oException
                Dim pg As Npgsql.PostgresException = TryCast(ex.InnerException, Npgsql.PostgresException)
                Return "error|" & If(pg Is Nothing, "", pg.SqlState) & "|" & ex.Message
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            End Try
        End Function

        Public Function GetString(ByVal key As String) As String
            Return Belneren.Web.Utility.iMessage.GetString(key)
        End Function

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
