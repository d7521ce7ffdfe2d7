Imports Xunit

Namespace DataAccess
    ''' <summary>
    ''' The PostgreSQL data process on a panel of the framework's own controls (iTextBox), as the
    ''' master form toolbar hands it its DataContainer: gid INC010106f (014, table incrpth, key
    ''' compid + hid), each call a signed-in request of the hosted site (PgSqlProcessSite).
    ''' </summary>
    <Collection("PgSqlProcessSite")>
    Public Class PgSqlProcessPanelTests

        <Fact>
        Public Sub PanelInsertQueryUpdateDelete()
            Dim site As ProcessWorker = PgSqlProcessSite.Worker
            Dim hid As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim row As String = " from incrpth where compid='01' and hid='" & hid & "'"

            ' keys returned under PostgreSQL's lower-case names, key controls read-only after the save
            Assert.Equal("01|" & hid & "|True|True", site.Insert(hid, "first", "12"))
            Assert.Equal("first|12", site.Scalar("select memo1||'|'||rownum" & row))

            Assert.Equal("first|12|True", site.Query(hid))

            site.Update(hid, "second", "30")
            Assert.Equal("second|30", site.Scalar("select memo1||'|'||rownum" & row))

            site.Delete(hid)
            Assert.Equal("0", site.Scalar("select count(*)" & row))
        End Sub

        ' DB_Behavior "bi": the gid's apmodelg.addcondition runs before the insert, with @@memo1#r@@
        ' taken from the panel; a result "0" stops the save and nothing is written.
        <Fact>
        Public Sub AddConditionStopsTheInsert()
            Dim site As ProcessWorker = PgSqlProcessSite.Worker
            Dim hid As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim condition As String = "select case when '@@memo1#r@@'='blocked' then '0' else '1' end"
            Assert.Equal("不符合新增條件,不能新增!", site.InsertUnderAddCondition(condition, hid, "blocked"))
            Assert.Equal("0", site.Scalar("select count(*) from incrpth where compid='01' and hid='" & hid & "'"))
        End Sub

    End Class
End Namespace
