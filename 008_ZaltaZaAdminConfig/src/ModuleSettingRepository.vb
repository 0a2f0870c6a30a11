' Wraps stored-procedure calls to the admin-tool database for module lookups, module subscriptions
' and user login status. The constructor creates one SQLHelper from the admin-tool connection
' string, and every method reuses it. Each method puts its arguments into a dictionary keyed by
' "@"-prefixed parameter names, runs the named procedure, and returns either a single scalar, the
' first result table, or the first cell of that table. Nothing here catches errors, so any
' exception thrown by SQLHelper reaches the caller unchanged.
Imports System.Data
Public Class ModuleSettingRepository
    Private objSqlHelper As SQLHelper
    Public Sub New()
        objSqlHelper = New SQLHelper(PelnoZo.AdminToolConnectionString)
    End Sub
    Public Function GetModuleVirtualDirectory(ModuleId As Integer) As String
        Dim SPName As String = "sp_Web_GetModulevirtualDirectoryName"
        Dim dictparam As New Dictionary(Of String, Object)
        dictparam.Add("@ModuleId", ModuleId)
        ' CStr turns whatever scalar GetSingleResult returns into text, so a numeric result comes
        ' back as its string form.
        Return CStr(objSqlHelper.GetSingleResult(SPName, dictparam))
    End Function
    Public Function GetModuleList() As DataTable
        Dim SPName As String = "SP_Web_GetAllModuleList"
        ' This is the only call made without a parameter dictionary. Only the first result set is
        ' kept; any later sets the procedure returns are discarded.
        Return objSqlHelper.GetMultipleResultSets(SPName).Tables(0)
    End Function

    Public Function GetSubscribedModules(GUID As Integer, RoleId As String) As DataTable
        Dim SPName As String = "SP_Web_GetSubscribedModules"
        Dim dictparam As New Dictionary(Of String, Object)
        dictparam.Add("@GUID", GUID)
        dictparam.Add("@RoleId", RoleId)
        Return objSqlHelper.GetMultipleResultSets(SPName, dictparam).Tables(0)
    End Function

    Public Function GetSubscribedModulesByUserId(UserId As String) As DataTable
        Dim SPName As String = "SP_Web_GetSubscribedModulesByUserId"
        Dim dictparam As New Dictionary(Of String, Object)
        dictparam.Add("@UserId", UserId)
        Return objSqlHelper.GetMultipleResultSets(SPName, dictparam).Tables(0)
    End Function

    Public Function UpdateLoginStatus(UserId As String, LoginStatus As Boolean, GUID As Integer, IpAddress As String, MachineName As String, Browser As String, OperatingSystem As String, Remarks As String, LogID As String, Optional ModuleId As Integer = 0) As String
        Dim SPName As String = "SP_Web_UpdateLogin"
        Dim dictparam As New Dictionary(Of String, Object)
        dictparam.Add("@UserID", UserId)
        dictparam.Add("@LoggedIn", LoginStatus)
        dictparam.Add("@GUID", GUID)
        dictparam.Add("@IPAddress", IpAddress)
        dictparam.Add("@MachineName", MachineName)
        dictparam.Add("@Browser", Browser)
        dictparam.Add("@OperatingSystem", OperatingSystem)
        dictparam.Add("@Remarks", Remarks)
        dictparam.Add("@LogID", LogID)
        ' When the caller leaves out ModuleId, it is still sent to the procedure, with the value
        ' 0.
        dictparam.Add("@ModuleId", ModuleId)
        ' Reads row 0, column 0 of the first table. If that table has no rows, Rows(0) throws
        ' instead of returning a value.
        Return objSqlHelper.GetMultipleResultSets(SPName, dictparam).Tables(0).Rows(0)(0).ToString()
    End Function
    Public Function GetModuleSubscriptionByGUID(GUID As Integer, ModuleID As String) As DataTable
        Dim SPName As String = "SP_Web_GetModuleSubscriptionByGUID"
        Dim dictparam As New Dictionary(Of String, Object)
        dictparam.Add("@GUID", GUID)
        dictparam.Add("@ModuleID", ModuleID)
        Return objSqlHelper.GetMultipleResultSets(SPName, dictparam).Tables(0)
    End Function
    Public Function CheckLoginStatus(UserId As String) As DataTable
        Dim SPName As String = "SP_Web_CheckLoginStatus"
        Dim dictparam As New Dictionary(Of String, Object)
        dictparam.Add("@UserID", UserId)
        Return objSqlHelper.GetMultipleResultSets(SPName, dictparam).Tables(0)
    End Function
End Class
