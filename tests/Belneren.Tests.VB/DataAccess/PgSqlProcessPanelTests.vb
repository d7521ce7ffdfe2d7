Imports Belneren.Tests.Grid
Imports Xunit

Namespace DataAccess
    ''' <summary>
    ''' The PostgreSQL data process on a panel of the framework's own controls (iTextBox), as the
    ''' master form toolbar hands it its DataContainer, in signed-in requests of the hosted site:
    ''' the test program's gids on aptab, whose key tabid is a serial.
    ''' </summary>
    <Collection("GridSite")>
    Public Class PgSqlProcessPanelTests

        Private Shared Function Panel(ByVal op As String, ByVal gid As String, ByVal fields As String) As String
            Return PgSqlProcessProgram.Host().Request(PgSqlProcessProgram.PageType, "EIS/PGP01f.aspx?op=" & op & "&gid=" & gid, fields)
        End Function

        <Fact>
        Public Sub PanelInsertQueryUpdateDeleteOfAptab()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Try
                ' the generated key comes back into its control (RETURNING)
                Dim answer() As String = Panel("insert", "PGP01f", "TabTitle=first&TabOrder=1&UserID=" & user).Split("|"c)
                Dim tabid As String = answer(0)
                Assert.Equal(host.Scalar("select tabid from aptab where userid='" & user & "'"), tabid)
                Dim row As String = " from aptab where tabid=" & tabid

                ' the key arrives as text and is bound as the integer column's type; the key control turns read-only
                Assert.Equal(tabid & "|first|True", Panel("query", "PGP01f", "TabID=" & tabid))

                Panel("update", "PGP01f", "TabID=" & tabid & "&TabTitle=second&TabOrder=2&UserID=" & user)
                Assert.Equal("second|2", host.Scalar("select tabtitle||'|'||taborder" & row))

                Panel("delete", "PGP01f", "TabID=" & tabid)
                Assert.Equal("0", host.Scalar("select count(*)" & row))
            Finally
                host.Execute("delete from aptab where userid='" & user & "'")
            End Try
        End Sub

        ' DB_Behavior "bi": the gid's apmodelg.addcondition runs before the insert, with @@tabtitle#r@@
        ' taken from the panel; a result "0" stops the save and nothing is written.
        <Fact>
        Public Sub AddConditionStopsTheInsert()
            Dim host As GridHost = PgSqlProcessProgram.Host()
            Dim user As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
            Try
                Assert.Equal("error||不符合新增條件,不能新增!", Panel("insert", "PGP02f", "TabTitle=blocked&UserID=" & user))
                Assert.Equal("0", host.Scalar("select count(*) from aptab where userid='" & user & "'"))
                Assert.Equal("first", Panel("insert", "PGP02f", "TabTitle=first&UserID=" & user).Split("|"c)(1))
            Finally
                host.Execute("delete from aptab where userid='" & user & "'")
            End Try
        End Sub

    End Class
End Namespace
