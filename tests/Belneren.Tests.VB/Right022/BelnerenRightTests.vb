Imports Belneren.Web.Right
Imports Xunit

Namespace Right022
    Public Class BelnerenRightTests

        ' The login of oisengine takes the seeded administrator with the password admin and
        ' refuses a wrong one.
        <Fact>
        Public Sub LogInUserChecksThePassword()
            Using right As BelnerenRight = BelnerenRightDBSeletor.GetRightDB()
                Assert.IsType(Of PgSqlRight)(right)
                Assert.True(right.LogInUser("admin", "admin"))
                Assert.False(right.LogInUser("admin", "wrong"))
            End Using
        End Sub

        ' Saving a user's roles leaves exactly the roles of the list, and deleting the user
        ' removes the memberships too.
        <Fact>
        Public Sub UpdateRolesToUserSetsTheUsersRoles()
            Using right As BelnerenRight = BelnerenRightDBSeletor.GetRightDB()
                right.InsertUser("t022user", "Test user")
                Try
                    right.UpdateRolesToUser("t022user", "ADMIN,")
                    Assert.Equal(1, right.RolesToUser("t022user").Count)
                    right.UpdateRolesToUser("t022user", "")
                    Assert.Equal(0, right.RolesToUser("t022user").Count)
                    right.UpdateUsersInRole("ADMIN", "admin,t022user")
                    Assert.Equal(2, right.UsersInRole("ADMIN").Count)
                Finally
                    right.DelUser("t022user")
                End Try
                Assert.Equal(1, right.UsersInRole("ADMIN").Count)
            End Using
        End Sub

    End Class
End Namespace
