Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Xunit

Namespace Modular021
    ''' <summary>
    ''' 021's batch queue on PostgreSQL, through the provider iSelector hands out (DatabaseType pgsql): a
    ''' statement sent is stored in batchservice under the next batch id and is unfinished while its row
    ''' waits; an error the batch service writes there comes back, and a row it took away is finished.
    ''' </summary>
    Public Class BatchQueueTests

        <Fact>
        Public Sub SentStatementWaitsInTheQueueUntilTheServiceTakesIt()
            Dim queue As iProvider = iSelector.GetDbClass()
            Dim sql As String = "update sample set qty = qty where code = '" & Guid.NewGuid().ToString("N").Substring(0, 12) & "'"
            Dim id As String = queue.SendMessage(sql)
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Assert.Equal(sql, db.ExecuteScalar("select sqlstr from batchservice where batchid=" & CInt(id)))
                Assert.False(queue.CheckIsFinished(id))

                db.ExecuteSQL("update batchservice set errmessage='failed' where batchid=" & CInt(id))
                Assert.Equal("failed", Assert.Throws(Of Exception)(Function() queue.CheckIsFinished(id)).Message)

                db.ExecuteSQL("delete from batchservice where batchid=" & CInt(id))
                Assert.True(queue.CheckIsFinished(id))
            Finally
                db.ExecuteSQL("delete from batchservice where batchid=" & CInt(id))
                db.Dispose()
            End Try
        End Sub

    End Class
End Namespace
