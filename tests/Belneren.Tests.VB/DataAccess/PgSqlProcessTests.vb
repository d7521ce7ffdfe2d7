Imports System.Collections.Specialized
Imports Xunit

Namespace DataAccess
    ''' <summary>
    ''' The PostgreSQL data process as DbSelector.GetDbProcess() hands it out (DatabaseType pgsql),
    ''' against the started database: apfavorates (005/006/011) and crmmails (003) through NV_*, run
    ''' in the hosted site (PgSqlProcessSite).
    ''' </summary>
    <Collection("PgSqlProcessSite")>
    Public Class PgSqlProcessTests

        Private Shared Function NewFavorite(ByVal userid As String) As NameValueCollection
            ' Mixed-case names, as callers write them; PostgreSQL's columns are lower case.
            Dim nv As New NameValueCollection
            nv.Add("UserID", userid)
            nv.Add("PgID", "EIS0101")
            nv.Add("isshortcut", "1")
            nv.Add("compid", "S01")
            Return nv
        End Function

        <Fact>
        Public Sub NameValueInsertUpdateDeleteOfApfavorates()
            Dim site As ProcessWorker = PgSqlProcessSite.Worker
            Dim userid As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim where As String = " from apfavorates where userid='" & userid & "' and pgid='EIS0101'"
            Assert.Equal("iPgSqlProcess", site.ProcessTypeName())

            Assert.Equal("True", site.NV("insert", NewFavorite(userid), "apfavorates"))
            Assert.Equal("1|0|S01", site.Scalar("select isshortcut||'|'||isfavorates||'|'||compid" & where))

            Dim upd As New NameValueCollection
            upd.Add("userid", userid)
            upd.Add("pgid", "EIS0101")
            upd.Add("IsFavorates", "1")
            Assert.Equal("True", site.NV("update", upd, "apfavorates"))
            Assert.Equal("1|1", site.Scalar("select isshortcut||'|'||isfavorates" & where))

            Dim keys As New NameValueCollection
            keys.Add("UserID", userid)
            keys.Add("PGID", "EIS0101")
            Assert.Equal("True", site.NV("delete", keys, "apfavorates"))
            Assert.Equal("0", site.Scalar("select count(*)" & where))
        End Sub

        ' Text goes into a timestamp column and a bigint key, as 003 sends its mails: Npgsql 4 would
        ' send text, so the values are converted by column type.
        <Fact>
        Public Sub TextIsConvertedByColumnType()
            Dim site As ProcessWorker = PgSqlProcessSite.Worker
            Dim sessionid As String = Guid.NewGuid().ToString()
            Dim mail As New NameValueCollection
            mail.Add("title", "hello")
            mail.Add("senduser", "admin")
            mail.Add("rcuser", "admin")
            mail.Add("sessionid", sessionid)
            site.NV("insert", mail, "crmmails")
            Dim mailid As String = site.Scalar("select mailid from crmmails where sessionid='" & sessionid & "'")
            Try
                Dim where As New NameValueCollection
                where.Add("MailID", mailid)
                Dim upd As New NameValueCollection
                upd.Add("DDateTime", "2026/12/14")
                upd.Add("isreader", "1")
                Assert.Equal("True", site.NV("update", upd, "crmmails", where))
                Assert.Equal("2026/12/14|1", site.Scalar("select to_char(ddatetime,'YYYY/MM/DD')||'|'||isreader from crmmails where mailid=" & mailid))
            Finally
                Dim keys As New NameValueCollection
                keys.Add("mailid", mailid)
                site.NV("delete", keys, "crmmails")
            End Try
            Assert.Equal("0", site.Scalar("select count(*) from crmmails where sessionid='" & sessionid & "'"))
        End Sub

        <Fact>
        Public Sub DuplicateKeyInsertReportsItsError()
            Dim site As ProcessWorker = PgSqlProcessSite.Worker
            Dim userid As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            site.NV("insert", NewFavorite(userid), "apfavorates")
            Try
                Assert.Equal("error|23505|" & site.GetString("RecordExists"), site.NV("insert", NewFavorite(userid), "apfavorates"))
            Finally
                site.Scalar("delete from apfavorates where userid='" & userid & "'")
            End Try
        End Sub

    End Class
End Namespace
