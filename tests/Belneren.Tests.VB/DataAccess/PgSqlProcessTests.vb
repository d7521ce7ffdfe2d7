Imports System.Collections.Specialized
Imports Belneren.Web
Imports Belneren.Web.DataAccess
Imports Xunit

Namespace DataAccess
    ''' <summary>
    ''' The PostgreSQL data process as DbSelector.GetDbProcess() hands it out (DatabaseType pgsql),
    ''' against the started database: apfavorates (005/006/011) and crmmails (003) through NV_*.
    ''' </summary>
    Public Class PgSqlProcessTests

        Private Shared Function Scalar(ByVal sql As String) As String
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Return Convert.ToString(db.ExecuteScalar(sql))
            Finally
                db.Dispose()
            End Try
        End Function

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
            Dim userid As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim where As String = " from apfavorates where userid='" & userid & "' and pgid='EIS0101'"
            Dim db As BaseDataProcess = DbSelector.GetDbProcess()
            Assert.IsType(Of iPgSqlProcess)(db)

            Assert.True(db.NV_Insert(NewFavorite(userid), "apfavorates"))
            Assert.Equal("1|0|S01", Scalar("select isshortcut||'|'||isfavorates||'|'||compid" & where))

            Dim upd As New NameValueCollection
            upd.Add("userid", userid)
            upd.Add("pgid", "EIS0101")
            upd.Add("IsFavorates", "1")
            Assert.True(db.NV_Update(upd, "apfavorates"))
            Assert.Equal("1|1", Scalar("select isshortcut||'|'||isfavorates" & where))

            Dim keys As New NameValueCollection
            keys.Add("UserID", userid)
            keys.Add("PGID", "EIS0101")
            Assert.True(db.NV_Delete(keys, "apfavorates"))
            Assert.Equal("0", Scalar("select count(*)" & where))
        End Sub

        ' Text goes into a timestamp column and a bigint key, as 003 sends its mails: Npgsql 4 would
        ' send text, so the values are converted by column type.
        <Fact>
        Public Sub TextIsConvertedByColumnType()
            Dim sessionid As String = Guid.NewGuid().ToString()
            Dim db As BaseDataProcess = DbSelector.GetDbProcess()
            Dim mail As New NameValueCollection
            mail.Add("title", "hello")
            mail.Add("senduser", "admin")
            mail.Add("rcuser", "admin")
            mail.Add("sessionid", sessionid)
            db.NV_Insert(mail, "crmmails")
            Dim mailid As String = Scalar("select mailid from crmmails where sessionid='" & sessionid & "'")
            Try
                Dim where As New NameValueCollection
                where.Add("MailID", mailid)
                Dim upd As New NameValueCollection
                upd.Add("DDateTime", "2026/12/14")
                upd.Add("isreader", "1")
                db.NV_Update(upd, "crmmails", where)
                Assert.Equal("2026/12/14|1", Scalar("select to_char(ddatetime,'YYYY/MM/DD')||'|'||isreader from crmmails where mailid=" & mailid))
            Finally
                Dim keys As New NameValueCollection
                keys.Add("mailid", mailid)
                db.NV_Delete(keys, "crmmails")
            End Try
            Assert.Equal("0", Scalar("select count(*) from crmmails where sessionid='" & sessionid & "'"))
        End Sub

        <Fact>
        Public Sub DuplicateKeyInsertReportsItsError()
            Dim userid As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Dim db As BaseDataProcess = DbSelector.GetDbProcess()
            db.NV_Insert(NewFavorite(userid), "apfavorates")
            Try
                Dim ex As oException = Assert.Throws(Of oException)(Function() db.NV_Insert(NewFavorite(userid), "apfavorates"))
                Dim pg As Npgsql.PostgresException = Assert.IsType(Of Npgsql.PostgresException)(ex.InnerException)
                Assert.Equal("23505", pg.SqlState)
                Assert.Equal(Belneren.Web.Utility.iMessage.GetString("RecordExists"), ex.Message)
            Finally
                Scalar("delete from apfavorates where userid='" & userid & "'")
            End Try
        End Sub

    End Class
End Namespace
