Imports ZaltaZa.DocumentManagementDL
Imports ZaltaZa.Tests

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The VB repositories of the admin tool, called as the program calls them, against the SQL Server
''' stand-in that scripts/start.sh runs.
''' </summary>
Public Class AdminToolRepositoryTests

    <Fact>
    Public Sub UserLogsLogout_closes_only_the_open_log_of_that_user()
        TestHost.Sql("DELETE FROM UserLogs;")
        Dim repository As New DocumentManagementRepository()
        repository.UserLogsInsert(New List(Of String) From {"ravi", "Acme", "Stores", "1"})
        repository.UserLogsInsert(New List(Of String) From {"mira", "Acme", "Stores", "1"})
        Assert.Equal(1, repository.UserLogsLogout(New List(Of String) From {"ravi", "Acme", "Stores"}))
        Assert.Equal(0, repository.UserLogsLogout(New List(Of String) From {"ravi", "Acme", "Stores"}))
        Assert.Equal("mira", TestHost.Sql("SELECT User_Name FROM UserLogs WHERE Logout_Time IS NULL;"))
    End Sub
End Class
