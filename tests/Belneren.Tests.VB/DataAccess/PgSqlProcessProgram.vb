Imports System.Collections.Specialized
Imports Belneren.Tests.Grid
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls

Namespace DataAccess
    ''' <summary>
    ''' The test program PGP01 in the site's metadata store (in memory), on the desktop tab table
    ''' aptab (serial key tabid): form gid PGP01f, and PGP02f with an addcondition.
    ''' </summary>
    Friend NotInheritable Class PgSqlProcessProgram
        Private Shared _Added As Boolean

        Public Shared ReadOnly PageType As String = GetType(ProcessPage).AssemblyQualifiedName

        Public Shared Function Host() As GridHost
            Dim h As GridHost = GridSite.Host
            If Not _Added Then
                h.AddMetadata("apmodel", New String(,) {{"pgid", "PGP01"}, {"pid", "EIS"}, {"name", "Tabs"}, {"isdisplay", "1"}})
                h.AddMetadata("apmodelg", New String(,) {{"gid", "PGP01f"}, {"pgid", "PGP01"}, {"pid", "EIS"}, {"tbname", "aptab"}, {"formtype", "f"}})
                h.AddMetadata("apmodelg", New String(,) {{"gid", "PGP02f"}, {"pgid", "PGP01"}, {"pid", "EIS"}, {"tbname", "aptab"}, {"formtype", "f"},
                    {"addcondition", "select case when '@@tabtitle#r@@'='blocked' then '0' else '1' end"}})
                _Added = True
            End If
            Return h
        End Function
    End Class

    ''' <summary>
    ''' One call of the process DbSelector.GetDbProcess() gives, per request, in a signed-in request
    ''' of the site. ?op=insert|query|update|delete&amp;gid=: a panel of iTextBox controls TabID,
    ''' TabTitle, TabOrder and UserID (mixed-case IDs, PostgreSQL's columns are lower case), filled
    ''' from the posted fields, answers "TabID|TabTitle|TabID read-only". ?nv=insert|update|delete&amp;table=:
    ''' NV_* with the posted fields, answers its result. ?save=table: DB_SaveDataTable of one row of the
    ''' posted fields (text columns), answers "saved". An oException answers "error|SQLSTATE|message".
    ''' </summary>
    Public Class ProcessPage
        Inherits System.Web.UI.Page

        Private _Answer As String = ""

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim db As BaseDataProcess = DbSelector.GetDbProcess()
            Dim panel As New iPanel
            Controls.Add(panel)
            For Each id As String In New String() {"TabID", "TabTitle", "TabOrder", "UserID"}
                Dim box As New iTextBox
                box.ID = id
                box.iValue = Request.Form(id)
                panel.Controls.Add(box)
            Next
            Dim tabid As iTextBox = panel.Controls(0)
            Dim gid As String = Request.QueryString("gid")
            Try
                Select Case Request.QueryString("op")
                    Case "insert"
                        db.db_Insert(panel, gid)
                    Case "query"
                        Dim keys As New NameValueCollection
                        keys.Add("tabid", Request.Form("TabID"))
                        db.db_Query(panel, gid, keys)
                    Case "update"
                        db.db_Update(panel, gid)
                    Case "delete"
                        db.db_Delete(panel, gid)
                End Select
                _Answer = tabid.iValue & "|" & CType(panel.Controls(1), iTextBox).iValue & "|" & tabid.ReadOnly
                Dim values As New NameValueCollection(Request.Form)
                Select Case Request.QueryString("nv")
                    Case "insert"
                        _Answer = db.NV_Insert(values, Request.QueryString("table")).ToString
                    Case "update"
                        _Answer = db.NV_Update(values, Request.QueryString("table")).ToString
                    Case "delete"
                        _Answer = db.NV_Delete(values, Request.QueryString("table")).ToString
                End Select
                If Request.QueryString("save") <> "" Then
                    Dim dt As New DataTable(Request.QueryString("save"))
                    For Each name As String In Request.Form.AllKeys
                        dt.Columns.Add(name)
                    Next
                    Dim row As DataRow = dt.NewRow()
                    For Each name As String In Request.Form.AllKeys
                        row(name) = Request.Form(name)
                    Next
                    dt.Rows.Add(row)
                    _Answer = "saved" & db.DB_SaveDataTable(dt)
                End If
            Catch ex As Belneren.Web.oException
                Dim pg As Npgsql.PostgresException = TryCast(ex.InnerException, Npgsql.PostgresException)
                _Answer = "error|" & If(pg Is Nothing, "", pg.SqlState) & "|" & ex.Message
            End Try
        End Sub

        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            writer.Write(_Answer)
        End Sub
    End Class
End Namespace
