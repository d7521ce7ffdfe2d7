Imports Belneren.Tests.Grid
Imports Xunit

Namespace DataAccess
    ''' <summary>
    ''' The PostgreSQL data process as DbSelector.GetDbProcess() hands it out (DatabaseType pgsql),
    ''' through NV_* on the user table apuser, as 003 CRM010303Set saves a user's mail settings, in
    ''' requests of the hosted site.
    ''' </summary>
    <Collection("GridSite")>
    Public Class PgSqlProcessTests

        Private Shared Function NV(ByVal op As String, ByVal fields As String) As String
            Return PgSqlProcessProgram.Host().Request(PgSqlProcessProgram.PageType, "EIS/PGP01f.aspx?nv=" & op & "&table=apuser", fields)
        End Function

        <Fact>
        Public Sub NameValueInsertUpdateDeleteOfApuser()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim row As String = " from apuser where userid='" & user & "'"
            Try
                ' mixed-case names, as callers write them; PostgreSQL's columns are lower case
                Assert.Equal("True", NV("insert", "UserID=" & user & "&UName=tester&LoginUser=0"))
                Assert.Equal("tester|0", host.Scalar("select uname||'|'||loginuser" & row))

                Assert.Equal("True", NV("update", "userid=" & user & "&Mail=t@127.0.0.1&mailport=25"))
                Assert.Equal("tester|t@127.0.0.1|25", host.Scalar("select uname||'|'||mail||'|'||mailport" & row))

                Assert.Equal("True", NV("delete", "USERID=" & user))
                Assert.Equal("0", host.Scalar("select count(*)" & row))
            Finally
                host.Execute("delete" & row)
            End Try
        End Sub

        <Fact>
        Public Sub DuplicateKeyInsertReportsItsError()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Try
                NV("insert", "userid=" & user & "&loginuser=0")
                Assert.Equal("error|23505|" & host.Request(GetType(RecordExistsPage).AssemblyQualifiedName, "EIS/x.aspx", Nothing), NV("insert", "userid=" & user & "&loginuser=0"))
            Finally
                host.Execute("delete from apuser where userid='" & user & "'")
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Answers the site's RecordExists message.
    ''' </summary>
    Public Class RecordExistsPage
        Inherits System.Web.UI.Page

        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            writer.Write(Belneren.Web.Utility.iMessage.GetString("RecordExists"))
        End Sub
    End Class
End Namespace
