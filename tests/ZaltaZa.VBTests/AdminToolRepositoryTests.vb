Imports ZaltaZa.AdminConfig
Imports ZaltaZa.DocumentManagementDL
Imports ZaltaZa.ErrorHandler
Imports ZaltaZa.Tests

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The VB repositories of the admin tool, called as the program calls them, against the SQL Server
''' stand-in that scripts/start.sh runs.
''' </summary>
Public Class AdminToolRepositoryTests

    <Fact>
    Public Sub InsertUpdateErrorLogging_answers_the_new_id_and_updates_it_when_given()
        Dim repository As New ErrorLogRepository()
        Dim message As New ErrorMessage With {.ErrorMessageDescription = "first", .ModuleName = "Stores", .ErrorMessageDate = New Date(2026, 2, 1)}
        Dim id As Integer = repository.InsertUpdateErrorLogging(message, Nothing)
        Assert.True(id > 0)
        message.ErrorMessageID = id
        message.ErrorMessageDescription = "second"
        Assert.Equal(id, repository.InsertUpdateErrorLogging(message, Nothing))
        Assert.Equal("second", TestHost.Sql("SELECT ErrorMessageDescription FROM ErrorMessage WHERE ErrorMessageID = " & id))
    End Sub

    <Fact>
    Public Sub UpdateLoginStatus_signs_in_with_a_new_log_and_signs_out_that_log()
        Dim repository As New ModuleSettingRepository()
        Dim logId As String = repository.UpdateLoginStatus("vb-1", True, 3, "", "", "", "", "", "0")
        Dim other As String = repository.UpdateLoginStatus("vb-1", True, 3, "", "", "", "", "", "0")
        Assert.NotEqual(logId, other)
        Assert.Equal(logId, repository.UpdateLoginStatus("vb-1", False, 3, "", "", "", "", "", logId))
        Assert.Equal("0", TestHost.Sql("SELECT LoggedIn FROM LoginLog WHERE LogID = " & logId))
        Assert.Equal("1", TestHost.Sql("SELECT LoggedIn FROM LoginLog WHERE LogID = " & other))
    End Sub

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
