Imports ZaltaZa.DataService
Imports ZaltaZa.Tests
Imports ZaltaZa.UserRight

''' <summary>UserRightRepository and BudgetDataRepository, called as a caller would, against the stand-in.</summary>
Public Class UserRightAndBudgetRepositoryTests

    <Fact>
    Public Sub Rights_written_come_back_from_the_sql_text_across_catalogs()
        ' Two projects and one company are seeded so that the rights written below can be resolved
        ' to names.
        TestHost.Sql("DELETE FROM UserRights; DELETE FROM Project; DELETE FROM company;" &
            "INSERT INTO Project (Projno, Projnm) VALUES (10, 'Tower A'), (11, 'Tower B'); INSERT INTO company (Company_No, Name, GSTIN, State_Id) VALUES (3, 'Acme', '', 27);")
        Dim repository As New UserRightRepository()
        ' Both projects get a right row, but only project 10 has IsRight 1, so the load has to
        ' filter on that flag and not only on a row being present.
        For Each project As Integer In {10, 11}
            repository.InsertUpdate(New ZaltaZa.UserRight.UserRight With {.PCUserId = "u7", .RightType = 1, .RightId = project, .IsRight = If(project = 10, 1, 0), .Status = 1})
        Next
        repository.InsertUpdate(New ZaltaZa.UserRight.UserRight With {.PCUserId = "u7", .RightType = 6, .RightId = 3, .IsRight = 1, .Status = 1})
        ' Right type 1 comes back as project rows with a Projnm column.
        Dim projects As DataTable = repository.Load("u7", 1).Tables(0)
        ' Only Tower A appears, because Tower B's right has IsRight 0.
        Assert.Equal({"Tower A"}, projects.AsEnumerable().Select(Function(r) r("Projnm").ToString()).ToArray())
        ' Right type 6 comes back as the company row with its Name.
        Assert.Equal("Acme", repository.Load("u7", 6).Tables(0).Rows(0)("Name"))
        ' An unknown user gives an empty table, not an error.
        Assert.Equal(0, repository.Load("nobody", 1).Tables(0).Rows.Count)
        ' Type 4 is expected to throw InvalidOperationException instead of returning an empty
        ' table.
        Assert.Throws(Of InvalidOperationException)(Function() repository.Load("u7", 4))
    End Sub

    <Fact>
    Public Sub Menu_permissions_are_loaded_per_category_and_saved_back()
        ' Three categories are seeded, but only Manager has a stored permission, for Issue, so
        ' every other cell starts empty.
        TestHost.Sql("DELETE FROM Module; DELETE FROM Menu; DELETE FROM UserCategory; DELETE FROM MenuPermission;" &
            "INSERT INTO Module (Module_Id, Module_Name, IsActive) VALUES (1, 'Stores', 1);" &
            "INSERT INTO Menu (Menu_Id, Module_Id, Menu_Name, Menu_Caption, Serial_No) VALUES (1, 1, 'Issue', 'Material issue', 1), (2, 1, 'Receipt', 'Material receipt', 2);" &
            "INSERT INTO UserCategory VALUES (1, 'Clerk', 'Stores'), (2, 'Manager', 'Stores'), (5, 'Auditor', 'Stores');" &
            "INSERT INTO MenuPermission VALUES (2, 'Issue', 'Material issue', 'Stores', '1');")
        Dim repository As New UserRightRepository()
        Dim permissions As DataTable = repository.LoadMenuPermission("Stores")
        ' The pivot has the menu name, the caption column named Menu, and one column per category,
        ' named after it and in seeded order.
        Assert.Equal({"Menu_Name", "Menu", "Clerk", "Manager", "Auditor"}, permissions.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("1", permissions.Rows(0)("Manager"))
        ' A category with no stored row reads as DBNull, not "0".
        Assert.Equal(DBNull.Value, permissions.Rows(0)("Clerk"))

        ' The table is edited in place and saved back whole, which grants Clerk the Receipt menu
        ' and Auditor the Issue menu.
        permissions.Rows(1)("Clerk") = "1"
        permissions.Rows(0)("Auditor") = "1"
        repository.InsertUpdateMenuPermissions(permissions, "Stores")
        ' Single requires exactly one permitted menu per category, so the save must not grant
        ' anything beyond the edited cells.
        Assert.Equal("Receipt", repository.LoadMenuRights(1, "Stores").AsEnumerable().Single(Function(r) r("Permission").ToString() = "1")("Menu_Name"))
        Assert.Equal("Issue", repository.LoadMenuRights(5, "Stores").AsEnumerable().Single(Function(r) r("Permission").ToString() = "1")("Menu_Name"))
    End Sub

    <Fact>
    Public Sub Roles_give_menus_modules_processes_and_page_controls()
        ' A new Guid per run keeps the role id unique, and it is inserted as text into every table
        ' that refers to the role.
        Dim role As Guid = Guid.NewGuid()
        TestHost.Sql("DELETE FROM Roles; DELETE FROM UsersInRoles; DELETE FROM RoleRights; DELETE FROM Menu; DELETE FROM Module; DELETE FROM ProcessMast; DELETE FROM PageSecurity;" &
            "INSERT INTO Roles VALUES ('" & role.ToString() & "', 'Storekeeper'); INSERT INTO UsersInRoles VALUES ('u9', '" & role.ToString() & "');" &
            "INSERT INTO Module (Module_Id, Module_Name, IsActive) VALUES (1, 'Stores', 1), (2, 'Payroll', 1);" &
            "INSERT INTO Menu (Menu_Id, Module_Id, Menu_Name, Menu_Type) VALUES (1, 1, 'Issue', 1), (2, 1, 'Audit', 1);" &
            "INSERT INTO ProcessMast VALUES (5, 'Approve issue', 1), (6, 'Close year', 1);" &
            "INSERT INTO PageSecurity VALUES (1, 'IssuePage', 'btnSave'), (2, 'IssuePage', 'btnDelete');" &
            "INSERT INTO RoleRights VALUES ('" & role.ToString() & "', 1, 1, 1), ('" & role.ToString() & "', 2, 1, 0), ('" & role.ToString() & "', 3, 5, 1), ('" & role.ToString() & "', 4, 1, 0);")
        Dim repository As New UserRightRepository()
        ' The role name goes in, and the role's Guid comes back.
        Assert.Equal(role, repository.GetRoleIdForUser("Storekeeper"))
        ' Audit is left out because its RoleRights flag is 0.
        Assert.Equal("Issue", repository.GetMenuListByRoleId(role.ToString(), 1, 1).Rows.Cast(Of DataRow)().Single()("Menu_Name"))
        ' Unlike the role query, this lists both menus, with HasRight 1 for Issue and 0 for Audit,
        ' in that order.
        Assert.Equal({1, 0}, repository.GetAllMenuListByUserId("u9", 1, 1).AsEnumerable().Select(Function(r) CInt(r("HasRight"))).ToArray())
        Assert.Equal("Stores", repository.GetModuleListByUserId("u9", 2).Rows.Cast(Of DataRow)().Single()("Module_Name"))
        ' Process 6 has no RoleRights row, so only process 5 is returned.
        Assert.Equal("Approve issue", repository.GetProcessListByRoleId(role.ToString(), 3, 1, 0).Rows.Cast(Of DataRow)().Single()("ProcessNM"))
        ' btnDelete, control 2, has no RoleRights row, so only btnSave is returned.
        Assert.Equal("btnSave", repository.GetPageSecurityByUserId("u9", 4, "IssuePage").Rows.Cast(Of DataRow)().Single()("Control_Name"))
    End Sub

    <Fact>
    Public Sub Budget_consumption_answers_True_or_False_with_the_refusal()
        ' The budget row gives the balance of 300 that the refusal text quotes, and the recovery
        ' row for document 44 starts without Confirmed set.
        TestHost.Sql("DELETE FROM WBSBudget; DELETE FROM Requisition; DELETE FROM BudgetConsumeRecovery;" &
            "INSERT INTO WBSBudget VALUES (1, 10, 100, 'Foundation', 1000, 300, '2027-03-31'); INSERT INTO Requisition VALUES (1, 10, 1, 50, 5);" &
            "INSERT INTO BudgetConsumeRecovery (WB_Id, Amount, Ref_Type, Ref_Id) VALUES (1, 20, 1, 44);")
        Dim repository As New BudgetDataRepository()
        ' An amount of 250 fits within 300 and gives "True", while 301 gives "False#" followed by
        ' the reason.
        Assert.Equal("True", repository.ValidateBudgetConsumption(10, 1, "1", 250D))
        Assert.StartsWith("False#Order amount 301 exceeds the budget balance 300.", repository.ValidateBudgetConsumption(10, 1, "1", 301D))
        ' Consuming for document 44 finds its recovery row and marks it confirmed.
        Assert.Equal("True", repository.BudgetConsumed(1, 44, "asha", "pc"))
        Assert.Equal("1", TestHost.Sql("SELECT Confirmed FROM BudgetConsumeRecovery WHERE Ref_Id = 44"))
        ' Document 45 has no recovery row, so the call answers with a False refusal and does not
        ' throw.
        Assert.StartsWith("False#No budget consumption recorded for document 45.", repository.BudgetConsumed(1, 45, "asha", "pc"))
    End Sub
End Class
