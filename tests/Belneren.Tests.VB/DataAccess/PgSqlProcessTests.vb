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

        ''' <summary>
        ''' Posts the fields to ProcessPage with ?nv=op&amp;table=apuser. The page answers the
        ''' Boolean result of NV_Insert, NV_Update or NV_Delete as text, for example "True", or
        ''' "error|SQLSTATE|message" when it catches an oException.
        ''' </summary>
        Private Shared Function NV(ByVal op As String, ByVal fields As String) As String
            Return PgSqlProcessProgram.Host().Request(PgSqlProcessProgram.PageType, "EIS/PGP01f.aspx?nv=" & op & "&table=apuser", fields)
        End Function

        <Fact>
        Public Sub NameValueInsertUpdateDeleteOfApuser()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            ' "t" plus 12 hex digits of a new GUID gives each run its own user id, so the cleanup
            ' in Finally deletes only this test's row.
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim row As String = " from apuser where userid='" & user & "'"
            Try
                ' mixed-case names, as callers write them; PostgreSQL's columns are lower case
                Assert.Equal("True", NV("insert", "UserID=" & user & "&UName=tester&LoginUser=0"))
                ' The row is read back to show that the mixed-case field names reached
                ' PostgreSQL's lower-case columns.
                Assert.Equal("tester|0", host.Scalar("select uname||'|'||loginuser" & row))

                ' The update finds the row by userid. Uname is not posted and keeps "tester", as
                ' the next check shows.
                Assert.Equal("True", NV("update", "userid=" & user & "&Mail=t@127.0.0.1&mailport=25"))
                Assert.Equal("tester|t@127.0.0.1|25", host.Scalar("select uname||'|'||mail||'|'||mailport" & row))

                ' Even "USERID" in upper case still matches the key, and the count afterwards is
                ' 0.
                Assert.Equal("True", NV("delete", "USERID=" & user))
                Assert.Equal("0", host.Scalar("select count(*)" & row))
            Finally
                ' Runs even when an assertion fails midway. After a passing run there is nothing
                ' left to delete.
                host.Execute("delete" & row)
            End Try
        End Sub

        <Fact>
        Public Sub DuplicateKeyInsertReportsItsError()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Try
                ' The first insert's answer is not checked. It only creates the row that the
                ' second insert with the same key collides with (SQLSTATE 23505, unique
                ' violation).
                NV("insert", "userid=" & user & "&loginuser=0")
                ' The expected message comes from the site itself through RecordExistsPage, so the
                ' test does not depend on the message's text or language.
                Assert.Equal("error|23505|" & host.Request(GetType(RecordExistsPage).AssemblyQualifiedName, "EIS/x.aspx", Nothing), NV("insert", "userid=" & user & "&loginuser=0"))
            Finally
                host.Execute("delete from apuser where userid='" & user & "'")
            End Try
        End Sub

        ''' <summary>
        ''' ?save builds a one-row DataTable with one text column per posted field. The tests expect
        ''' exactly "saved", so DB_SaveDataTable's result adds nothing to the answer.
        ''' </summary>
        Private Shared Function Save(ByVal table As String, ByVal fields As String) As String
            Return PgSqlProcessProgram.Host().Request(PgSqlProcessProgram.PageType, "EIS/PGP01f.aspx?save=" & table, fields)
        End Function

        <Fact>
        Public Sub DataTableSaveIntoTableWithoutKey()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim other As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim row As String = " from aptabprogram where userid='" & user & "'"
            Try
                ' aptabprogram (a tab's programs) has no primary key: the row is only inserted, and
                ' the rows already in the table stay
                host.Execute("insert into aptabprogram(pgid,userid,tabid) values ('PGP01','" & other & "',2)")
                ' Another user's row is inserted first, so the checks below can show that the save
                ' leaves existing rows alone.
                Assert.Equal("saved", Save("aptabprogram", "pgid=PGP01&userid=" & user & "&tabid=1"))
                Assert.Equal("PGP01|1", host.Scalar("select pgid||'|'||tabid" & row))
                Assert.Equal("1", host.Scalar("select count(*) from aptabprogram where userid='" & other & "'"))
            Finally
                host.Execute("delete from aptabprogram where userid in ('" & user & "','" & other & "')")
            End Try
        End Sub

        <Fact>
        Public Sub DataTableSaveKeepsTheSerialKeyOfItsRow()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim row As String = " from aptab where userid='" & user & "'"
            Try
                host.Execute("insert into aptab(tabtitle,taborder,userid) values ('Old','1','" & user & "')")
                Dim tabid As String = host.Scalar("select tabid" & row)
                Assert.Equal("saved", Save("aptab", "tabid=" & tabid & "&tabtitle=New&taborder=1&userid=" & user))
                ' string_agg joins every row of the user with commas. Exactly "tabid|New" shows
                ' the save updated the row in place, not added a second row with a new serial key.
                Assert.Equal(tabid & "|New", host.Scalar("select string_agg(tabid||'|'||tabtitle,',')" & row))
            Finally
                host.Execute("delete" & row)
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Answers the site's RecordExists message.
    ''' </summary>
    Public Class RecordExistsPage
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' Writes the site's RecordExists message, which DuplicateKeyInsertReportsItsError uses as
        ''' the expected error text.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            writer.Write(Belneren.Web.Utility.iMessage.GetString("RecordExists"))
        End Sub
    End Class
End Namespace
