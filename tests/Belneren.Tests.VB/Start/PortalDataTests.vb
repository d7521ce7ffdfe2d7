Imports Belneren.Web.DataAccess
Imports Xunit

Namespace Start
    Public Class PortalDataTests

        ' A store whose connect string is empty (stores.connectstring empty, or no stores row: the
        ' logins of 005 and 007 read it with coalesce) runs on the database that a provider made
        ' without a connect string takes: outside a request, the configured ConnectString.
        <Fact>
        Public Sub EmptyConnectStringTakesTheConfiguredDatabase()
            Dim provider As BaseDataProvider = DbSelector.GetDbClass("")
            Try
                Dim dt As DataTable = provider.GetDataTable("select userid from apuser where userid='admin'")
                Assert.Equal(1, dt.Rows.Count)
            Finally
                provider.Dispose()
            End Try
        End Sub

    End Class
End Namespace
