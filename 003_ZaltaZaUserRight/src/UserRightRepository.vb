Imports System.Data.SqlClient
Imports System.Data.SqlDbType

''' <summary>
''' Keeps one SQLHelper on the admin connection plus the ds, dt and IDt fields, and most methods
''' overwrite dt with their latest result, so concurrent calls on one instance would replace each
''' other's dt.
''' </summary>
Public Class UserRightRepository
    Private ds As DataSet
    Private dt As DataTable
    ''' <summary>
    ''' Methods up to GetCategoryForUser use this admin-connection helper; the later Get methods
    ''' declare a local helper on the AdminTool connection that hides it.
    ''' </summary>
    Private objSqlHelper As New SQLHelper(PelnoZo.AdminConnectionString)
    Private IDt As New DataTable
#Region "Register Command  "
    ''' <summary>
    ''' Maps each UserRight property to a parameter of the insert-or-update procedure and passes the
    ''' helper's return value straight back to the caller.
    ''' </summary>
    Public Function InsertUpdate(ByVal ObjUserRight As UserRight) As Integer
        Dim StrSql As String = "sp_userrights_InsertUpdate_NEW"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@UserRight_Id", ObjUserRight.UserRightId)
        params.Add("@PCUser_ID", ObjUserRight.PCUserId)
        params.Add("@RightType", ObjUserRight.RightType)
        params.Add("@RightId", ObjUserRight.RightId)
        params.Add("@Right", ObjUserRight.IsRight)
        params.Add("@Status", ObjUserRight.Status)
        params.Add("@Remark", ObjUserRight.Remark)

        Return objSqlHelper.ExecuteStoredProcedure(StrSql, params, Nothing)
    End Function


    ''' <summary>
    ''' Returns one user's rights of one type as a one-table DataSet: each query joins the
    ''' user-rights table on RightId to the matching master table, keeps only rows of that type with
    ''' [Right]=1, and lists name then id, sorted by name through "order by 1".
    ''' </summary>
    Public Function Load(ByVal PcUserId As String, ByVal RightType As Integer) As DataSet
        Dim ds As DataSet
        Dim SQL As String = ""

        ' Types 4, 5 and 8, and any value not listed, leave SQL empty and take the first branch
        ' below.
        Select Case RightType
            Case 1
                SQL = "select h.Projnm,h.Projno from SyroTec.dbo.Project h join H2KHR.dbo.UserRights u on h.Projno=u.RightId where u.PCUser_ID=@PcUserId	and u.RightType=1 and u.[Right]=1 order by 1"
            Case 2
                SQL = "select hrpm.ProcessNM,hrpm.ProcessId from H2KHR.dbo.ProcessMast hrpm join H2KHR.dbo.UserRights hrur on hrpm.ProcessId=hrur.RightId where hrur.PCUser_ID=@PcUserId and hrur.RightType=2 and hrur.[Right]=1 order by 1"
            Case 3
                SQL = "select hem.MCat_Name,hem.MCat_Id from SyroTec.dbo.Material_Categories  hem join H2KHR.dbo.UserRights hrur on	hem.MCat_Id=hrur.RightId where hrur.PCUser_ID=@PcUserId and hrur.RightType=3 and hrur.[Right]=1 order by 1"
            Case 4
                SQL = ""
            Case 5
                SQL = ""
            Case 6
                SQL = "select Ac.Name,Ac.Company_No  from Accounts..company  Ac join H2KHR.dbo.UserRights hrur on Ac.Company_No=hrur.RightId where hrur.PCUser_ID=@PcUserId and hrur.RightType=6 and hrur.[Right]=1 order by 1"
            Case 7
                ' Type 7 also returns the [Right] column, which the filter fixes at 1.
                SQL = "select ade.[Event],ade.Event_Id,hrur.[Right]  from TELDAREXAdmin..Event_config ade join H2KHR.dbo.UserRights hrur on ade.Event_Id=hrur.RightId where hrur.PCUser_ID=@PcUserId and hrur.RightType=7 and hrur.[Right]=1 order by 1"

            Case 8
                SQL = ""
        End Select
        ds = New DataSet
        If SQL = "" Then
            dt = objSqlHelper.GetQueryResults(SQL)
        Else
            Using conn As New SqlConnection(PelnoZo.AdminConnectionString)
                Using command As New SqlCommand(SQL, conn)
                    ' The user id is bound as a VarChar parameter rather than concatenated into
                    ' the text, and a Nothing id is sent as an empty string.
                    command.Parameters.Add("@PcUserId", SqlDbType.VarChar).Value = If(PcUserId, String.Empty)
                    Using adp As New SqlDataAdapter(command)
                        ' Filling a new table here also replaces the dt field, so the table added
                        ' to ds below is the one just filled.
                        dt = New DataTable
                        adp.Fill(dt)
                    End Using
                End Using
            End Using
        End If
        ds.Tables.Add(dt)

        Return ds
    End Function
#End Region
#Region "DashboardAdminTool"

    ''' <summary>
    ''' Returns the first result set of the menu-list procedure and also stores it in dt;
    ''' LoadMenuPermission and SaveMenuRecord rely on column 0 being the menu name and column 1 the
    ''' menu value, with category columns appended from index 2.
    ''' </summary>
    Function PopulateMenuName(ByVal strModuleName As String) As DataTable
        Dim ds As New DataSet
        Dim StrSql As String = "sp_web_GetMenuList"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@ModuleName", strModuleName)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Fills one category column of pdt in place by asking the permission procedure about each
    ''' row's menu name in column 0 and writing the first cell of the first result; rows with no
    ''' result keep their value, which is DBNull for a column just added, and the same table is
    ''' returned.
    ''' </summary>
    Function PopulatePermission(ByVal pdt As DataTable, ByVal catId As Integer, ByVal strModuleName As String, ByVal ColumnNumber As Integer) As DataTable
        Dim i As Integer = 0
        ' One procedure call per menu row, so 40 menus and 3 categories cost 120 calls in
        ' LoadMenuPermission.
        For i = 0 To pdt.Rows.Count - 1
            Dim params As New Dictionary(Of String, Object)
            params.Add("@MenuName", pdt.Rows(i)(0))
            params.Add("@catId", catId)
            params.Add("@ModuleName", strModuleName)
            Dim pdt1 As New DataTable
            pdt1 = objSqlHelper.GetMultipleResultSets("sp_web_GetMenuPermission", params, Nothing).Tables(0)
            If pdt1.Rows.Count > 0 Then
                pdt.Rows(i)(ColumnNumber) = pdt1.Rows(0)(0)
            End If
        Next
        Return pdt
    End Function

    ''' <summary>
    ''' Saves every category's column of UpdatedDT by calling SaveMenuRecord once per row of the
    ''' category list, with that row's column 0 as the id.
    ''' </summary>
    Function InsertUpdateMenuPermissions(ByVal UpdatedDT As DataTable, ByVal strModuleName As String) As Integer
        Dim dt1 As New DataTable
        dt1 = GetCategoryList(strModuleName)
        ' The function has no Return, so callers always receive 0; each SaveMenuRecord call also
        ' queries the category list again.
        For Each catrow As DataRow In dt1.Rows
            SaveMenuRecord(catrow(0), UpdatedDT, strModuleName)
        Next

    End Function

    ''' <summary>
    ''' Writes one category's permission for every menu row, one procedure call per row, reading the
    ''' value from the column that matches the category's position in the list.
    ''' </summary>
    Public Sub SaveMenuRecord(ByVal catId As Integer, ByVal UpdatedDT As DataTable, ByVal strModuleName As String)

        Dim params As New Dictionary(Of String, Object)
        ' LoadMenuPermission gives each category a column from 2 on, in the order of GetCategoryList.
        Dim ColumnNumber As Integer = 2
        ' Example: if the list yields ids 5, 9, 12, catId 9 exits after one increment, so
        ' ColumnNumber is 3; an id absent from the list leaves it at 2 plus the list length, past
        ' the last category column.
        For Each catrow As DataRow In GetCategoryList(strModuleName).Rows
            ' catrow(0) is an Object, so this comparison is late-bound and converts the stored
            ' value to compare it with the Integer.
            If catrow(0) = catId Then Exit For
            ColumnNumber = ColumnNumber + 1
        Next
        ' UpdatedDT must have the LoadMenuPermission layout: menu name in column 0, menu value in
        ' column 1, categories from column 2.
        For Each row As DataRow In UpdatedDT.Rows
            ' A new dictionary per row is needed because the same keys are added again and
            ' Dictionary.Add throws on a duplicate key.
            params = New Dictionary(Of String, Object)
            Dim StrSql As String = "sp_Web_SetPermission_InsertUpdate"
            params.Add("@Cat_Id", catId)
            params.Add("@Menu_Name", row(0))
            params.Add("@Permission", row(ColumnNumber))
            params.Add("@Menu", row(1))
            params.Add("@ModuleName", strModuleName)
            objSqlHelper.ExecuteStoredProcedure(StrSql, params, Nothing)
        Next row
    End Sub
    ''' <summary>
    ''' Builds the permission grid: the menu list gets one string column per category, named from
    ''' the category row's column 1 in GetCategoryList order, each filled by PopulatePermission, and
    ''' the result is kept in IDt and returned.
    ''' </summary>
    Public Function LoadMenuPermission(ByVal strModuleName As String) As DataTable
        IDt = PopulateMenuName(strModuleName)
        Dim dt As New DataTable
        ' Category columns start at index 2 because the menu list supplies two columns first;
        ' SaveMenuRecord derives the same index to read them back.
        Dim i As Integer = 2
        dt = GetCategoryList(strModuleName)
        For Each row As DataRow In dt.Rows
            ' DataTable column names must be unique, so two categories with the same name make
            ' Columns.Add throw.
            IDt.Columns.Add(row(1), GetType(String))
            IDt = PopulatePermission(IDt, row(0), strModuleName, i) 'insert user permissions in datatable IDt
            i = i + 1
        Next
        ' AcceptChanges marks every row unchanged, so later edits to the grid show as Modified
        ' against the loaded values.
        IDt.AcceptChanges()
        Return IDt
    End Function
    ''' <summary>
    ''' Returns the first result set of the procedure listing one category's menu rights in the
    ''' module, also stored in dt.
    ''' </summary>
    Public Function LoadMenuRights(ByVal CatId As Integer, ByVal strModuleName As String) As DataTable
        Dim ds As DataSet
        Dim StrSql As String = "sp_web_GetMenuRightsFromCategory"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@ModuleName", strModuleName)
        params.Add("@CatId", CatId)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Returns the module's categories from the first result set and sets both ds and dt; callers
    ''' read column 0 as the category id and column 1 as its name.
    ''' </summary>
    Public Function GetCategoryList(ByVal strModuleName As String) As DataTable
        ds = New DataSet
        Dim StrSql As String = "sp_webGetUserCategoryList"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@ModuleName", strModuleName)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function
    Public Function GetCategoryForUser(ByVal UserId As Integer) As Integer
        Dim StrSql As String = ""
        dt = objSqlHelper.GetQueryResults(StrSql)
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>
    ''' Shifts each character code up by 73 with Asc and Chr, so a character with code 65 becomes
    ''' the character with code 138; Decrypt applies the reverse shift.
    ''' </summary>
    Public Shared Function Encrypt(ByVal Name As String) As String
        Dim EncryptStr As String
        Dim i As Long
        Dim Key As Long = 73
        Dim Encrypted As String
        Dim TempStr As String

        ' Mid$ is 1-based, so i runs from 1 to the length; an empty Name skips the loop and
        ' returns Nothing rather than an empty string, because Encrypted is never assigned.
        For i = 1 To Len(Name)
            ' TempStr holds the code as a String, and the addition below converts it back to a
            ' number before Chr.
            TempStr = Asc(Mid$(Name, i, 1))
            TempStr = Chr(TempStr + Key)
            Encrypted = Encrypted & TempStr
        Next i

        EncryptStr = Encrypted

        Return EncryptStr

    End Function


    ''' <summary>
    ''' Subtracts 73 from each character code, undoing Encrypt, so code 138 returns to 65; an empty
    ''' input also returns Nothing.
    ''' </summary>
    Public Shared Function Decrypt(ByVal Name As String) As String
        Dim DecryptStr As String
        Dim i As Long
        Dim Key As Long = 73
        Dim Encrypted As String
        Dim TempStr As String

        For i = 1 To Len(Name)
            TempStr = Asc(Mid$(Name, i, 1))
            TempStr = Chr(TempStr - Key)
            Encrypted = Encrypted & TempStr
        Next i

        DecryptStr = Encrypted

        Return DecryptStr

    End Function

#End Region
    ' ''---Get Subscribed Menu---start-----26-04-2017
    Public Function GetSubscribedMenu(ByVal ModuleID As Integer, ByVal key As String, ByVal MenuLevel As Integer) As DataTable
        ' This local helper on the AdminTool connection hides the class field for this call only,
        ' and the procedure name is qualified with the admintool database; the first result set is
        ' returned.
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "admintool..SP_Web_GetMenuSubcription"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@ModuleID", ModuleID)
        params.Add("@LicenseKey", key)
        params.Add("@MenuLevel", MenuLevel)
        Return objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing).Tables(0)
    End Function
    '' ''---Get Subscribed Menu---End-----26-04-2017

    Public Function GetMenuListByRoleId(ByVal roleId As String, ByVal rightType As Integer, ByVal Menu_Type As Integer) As DataTable
        ' Lists menus for a role, right type and menu type from the first result set; like the
        ' methods below, it uses a local AdminTool helper and also stores the table in dt.
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetMenuList_ByRoleId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@RoleId", roleId)
        params.Add("@Right_Type", rightType)
        params.Add("@Menu_Type", Menu_Type)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Looks up a role's id by name; no row and a null RoleId both return Nothing, which for the
    ''' Guid value type means Guid.Empty.
    ''' </summary>
    Public Function GetRoleIdForUser(ByVal RoleName As String) As Guid
        Dim dt As DataTable
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetRoleIdForUser"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@RoleName", RoleName)
        dt = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing).Tables(0)
        If dt.Rows.Count = 0 Then Return Nothing
        ' The procedure must return a column named RoleId, or Item throws.
        Dim roleId As Object = dt.Rows(0).Item("RoleId")
        If (roleId Is Nothing OrElse IsDBNull(roleId)) Then Return Nothing
        ' CType succeeds only when the value is already a Guid, as a uniqueidentifier column
        ' yields.
        Return CType(roleId, Guid)
    End Function
    ''' <summary>
    ''' Takes the same inputs as GetMenuListByRoleId but calls the procedure that lists all menus.
    ''' </summary>
    Public Function GetAllMenuListByRoleId(ByVal roleId As String, ByVal rightType As Integer, ByVal Menu_Type As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetMenuListAll_ByRoleId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@RoleId", roleId)
        params.Add("@Right_Type", rightType)
        params.Add("@Menu_Type", Menu_Type)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Lists modules for a role, filtered by right id, from the first result set.
    ''' </summary>
    Public Function GetModuleListByRoleId(ByVal roleId As String, ByVal right_Id As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetModuleList_ByRoleId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@RoleId", roleId)
        params.Add("@Right_Id", right_Id)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Lists processes for a role, narrowed by right type, reference id and right id.
    ''' </summary>
    Public Function GetProcessListByRoleId(ByVal roleId As String, ByVal Right_Type As Integer, ByVal Ref_Id As Integer, ByVal Right_Id As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetProcessList_ByRoleId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@RoleId", roleId)
        params.Add("@Right_Type", Right_Type)
        params.Add("@Ref_Id", Ref_Id)
        params.Add("@Right_Id", Right_Id)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function


    Public Function GetAllMenuListByUserId(ByVal UserId As String, ByVal rightType As Integer, ByVal Menu_Type As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetMenuListAll_ByUserId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@UserId", UserId)
        params.Add("@Right_Type", rightType)
        params.Add("@Menu_Type", Menu_Type)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

    Public Function GetModuleListByUserId(ByVal UserId As String, ByVal right_Id As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetModuleList_ByUserId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@UserId", UserId)
        params.Add("@Right_Id", right_Id)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

    Public Function GetProcessListByUserId(ByVal UserId As String, ByVal Right_Type As Integer, ByVal Ref_Id As Integer, ByVal Right_Id As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetProcessList_ByUserId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@UserId", UserId)
        params.Add("@Right_Type", Right_Type)
        params.Add("@Ref_Id", Ref_Id)
        params.Add("@Right_Id", Right_Id)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function


    ''' <summary>
    ''' Returns page-security rows for a user, right type and named page from the first result set.
    ''' </summary>
    Public Function GetPageSecurityByUserId(ByVal UserId As String, ByVal Right_Type As Integer, ByVal PageSecurityName As String) As DataTable
        Dim ds As New DataSet
        Dim objSqlHelper As New SQLHelper(PelnoZo.AdminToolConnectionString)
        Dim StrSql As String = "SP_Web_GetPageSecurity_ByUserId"
        Dim params As New Dictionary(Of String, Object)
        params.Add("@UserId", UserId)
        params.Add("@Right_Type", Right_Type)
        params.Add("@PageSecurityName", PageSecurityName)
        ds = objSqlHelper.GetMultipleResultSets(StrSql, params, Nothing)
        dt = ds.Tables(0)
        Return dt
    End Function

End Class
