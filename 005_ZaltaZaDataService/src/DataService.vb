' Four repository classes wrap stored-procedure calls for purchasing, budget, contracting and
' engineering data, each over its own SQLHelper built from a PelnoZo connection string. Each
' lookup method packs its arguments into a dictionary keyed by procedure parameter name, then
' passes the procedure name and that dictionary to GetMultipleResultSets and returns the DataSet
' unchanged. The two budget methods use ExecuteStoredProcedure instead and report the outcome as a
' string, so a SqlException becomes a message rather than a throw. The My namespace part adds a
' lazily created resource manager, a settable resource culture and a shared settings instance.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Lookups against the purchase database; every method follows the same
''' dictionary-then-GetMultipleResultSets pattern.
''' </summary>
Public Class PurchaseDataRepository

    ''' <summary>
    ''' Created once per repository instance in the constructor and reused by every method, so all
    ''' calls on one instance share the purchase connection string.
    ''' </summary>
    Private objSqlHelper As SQLHelper
    Public Sub New()
        MyBase.New()
        ' The helper is built before any method can run, so methods never see it as Nothing.
        objSqlHelper = New SQLHelper(PelnoZo.PurchaseConnectionString)
    End Sub

    Public Function GetSupplierList(ByVal strSuppName As String) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        dcInputParams.Add("@SuppName", strSuppName)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetSuppliers", dcInputParams, Nothing)
    End Function
    Public Function GetVehicleList(ByVal strVehicleNo As String) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        dcInputParams.Add("@VehicleNo", strVehicleNo)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetVehicleList", dcInputParams, Nothing)
    End Function
    Public Function GetRateList(ByVal Library_Id As Integer, ByVal RMName As String) As Data.DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()


        dcInputParams.Add("@Library_Id", Library_Id)
        dcInputParams.Add("@RMName", RMName)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetRateMasterHeader", dcInputParams, Nothing)
    End Function
    Public Function GetStoreList(ByVal Storename As String, ByVal ProjectID As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@Projno", ProjectID)
        dcInputParams.Add("@StoreName", Storename)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetStoreListByName", dcInputParams, Nothing)
    End Function
    Public Function GetAllStoreList(ByVal Storename As String) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@StoreName", Storename)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetAllStoreListByName", dcInputParams, Nothing)
    End Function
    Public Function GetSupplierListProjectWise(ByVal strSupplierName As String, ByVal intProjId As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object)
        dcInputParams = New Dictionary(Of String, Object)
        dcInputParams.Add("@SuppName", strSupplierName)
        dcInputParams.Add("@project_Id", intProjId)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetSupplierListProjectWiseAll", dcInputParams, Nothing)
    End Function


    Public Function GetPurchaseOrderList(ByVal strPoNo As String, ByVal intProjNo As Integer, ByVal intSuppNo As Integer, ByVal boolIsExpiredPO As Boolean, ByVal boolIsWithStatus As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object)
        dcInputParams = New Dictionary(Of String, Object)
        ' Dictionary.Add throws ArgumentException on a repeated key, so each parameter name must
        ' appear only once per call.
        dcInputParams.Add("@ProjNo", intProjNo)
        dcInputParams.Add("@SuppNo", intSuppNo)
        dcInputParams.Add("@IsExpiredPO", boolIsExpiredPO)
        dcInputParams.Add("@IsWithStatus", boolIsWithStatus)
        dcInputParams.Add("@PoNO", strPoNo)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetPurchaseOrderList", dcInputParams, Nothing)
    End Function



End Class

''' <summary>
''' Budget checks and updates, run against the engineering connection string instead of a separate
''' budget one.
''' </summary>
Public Class BudgetDataRepository

    Private objSqlHelper As SQLHelper

    Public Sub New()
        MyBase.New()
        objSqlHelper = New SQLHelper(PelnoZo.EngineeringConnectionString)
    End Sub

    ''' <summary>
    ''' Returns "True" whenever the procedure runs without a SqlException, and "False#" followed by
    ''' the exception message when one is caught; exceptions of other types propagate to the caller.
    ''' </summary>
    Public Function ValidateBudgetConsumption(ByVal ProjNo As Integer, ByVal Mode As Integer, ByVal REQIds As String, ByVal POD_NetAmt As Decimal) As String
        ' Starting at "True" means the success string does not depend on the row count the
        ' procedure reports.
        Dim strResult As String = "True"
        Try
            Dim intResult As Integer
            Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
            dcInputParams.Add("@ProjNo", ProjNo)
            dcInputParams.Add("@Mode", Mode)
            ' @ErrMsg is always sent as an empty string.
            dcInputParams.Add("@ErrMsg", "")
            dcInputParams.Add("@REQIds", REQIds)
            dcInputParams.Add("@POD_NetAmt", POD_NetAmt)
            ' REQIds is passed as a single string and POD_NetAmt as a Decimal, so any splitting of
            ' several ids happens inside the procedure.
            intResult = objSqlHelper.ExecuteStoredProcedure("SP_Web_ValidateBudgetConsumption", dcInputParams, Nothing)
            If intResult > 0 Then
                strResult = "True"
            End If
        Catch ex As SqlException
            ' With a message of "Over budget", the result is "False#Over budget"; callers can
            ' split at the first '#' to get the flag and the message, even if the message itself
            ' contains '#'.
            strResult = "False#" & ex.Message
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Follows the same "True" / "False#message" contract as ValidateBudgetConsumption, sending
    ''' Mode, No, UserName and CompName to SP_BudgetConsumed.
    ''' </summary>
    Public Function BudgetConsumed(ByVal Mode As Integer, ByVal No As Integer, ByVal UserName As String, ByVal CompName As String) As String
        Dim strResult As String = "True"
        Try
            Dim intResult As Integer
            Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
            dcInputParams.Add("@Mode", Mode)
            dcInputParams.Add("@No", No)
            dcInputParams.Add("@UserName", UserName)
            dcInputParams.Add("@CompName", CompName)
            intResult = objSqlHelper.ExecuteStoredProcedure("SP_BudgetConsumed", dcInputParams, Nothing)
            If intResult > 0 Then
                strResult = "True"
            End If
        Catch ex As SqlException
            strResult = "False#" & ex.Message
        End Try
        Return strResult
    End Function

End Class

''' <summary>
''' Contractor and work-order lookups over the contracting connection string.
''' </summary>
Public Class ContractingDataRepository

    Private objSqlHelper As SQLHelper

    Public Sub New()

        MyBase.New()
        ' Every method in this class uses this one helper, so all of them reach the contracting
        ' database.
        objSqlHelper = New SQLHelper(PelnoZo.ContractingConnectionString)

    End Sub

    Public Function GetContractorList(ByVal strContractorName As String) As DataSet


        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        dcInputParams.Add("@cont_Name", strContractorName)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetContractorListFromName", dcInputParams, Nothing)

    End Function
    ''' <summary>
    ''' Filters by contractor, project and work-order number text; the ids are Integers and the
    ''' number is a String.
    ''' </summary>
    Public Function GetWorkOrderList(ByVal strWoNo As String, ByVal intContractorId As Integer, ByVal intProjId As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object)
        dcInputParams = New Dictionary(Of String, Object)
        dcInputParams.Add("@Contractor_Id", intContractorId)
        dcInputParams.Add("@ProjectId", intProjId)
        dcInputParams.Add("@Wo_No", strWoNo)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetWorkOrderList", dcInputParams, Nothing)
    End Function
    Public Function GetWorkOrderListFromWODetail(ByVal strWoNo As String, ByVal intContractorId As Integer, ByVal intLabourNo As Integer, ByVal intProjId As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object)
        dcInputParams = New Dictionary(Of String, Object)
        dcInputParams.Add("@Contractor_Id", intContractorId)
        dcInputParams.Add("@Wo_No", strWoNo)
        dcInputParams.Add("@ProjectId", intProjId)
        dcInputParams.Add("@LabourNo", intLabourNo)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetWorkOrderListFromWODetail_PageWise", dcInputParams, Nothing)
    End Function
    Public Function GetDepartMentalLabourBillList(ByVal strBillNo As String, ByVal intProjId As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object)
        dcInputParams = New Dictionary(Of String, Object)
        dcInputParams.Add("@ProjNo", intProjId)
        dcInputParams.Add("@DeptBill_SrNo", strBillNo)

        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetDeptLabourBillNoList", dcInputParams, Nothing)
    End Function

End Class


''' <summary>
''' Project, library, labour, equipment and task lookups over the engineering connection string, the
''' same one BudgetDataRepository uses.
''' </summary>
Public Class EngineeringDataRepository
    Private objSqlHelper As SQLHelper

    Public Sub New()

        MyBase.New()
        objSqlHelper = New SQLHelper(PelnoZo.EngineeringConnectionString)

    End Sub
    Public Function GetProjectList(ByVal strProjName As String, ByVal RoleID As String) As DataSet


        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        dcInputParams.Add("@Project_Name", strProjName)
        dcInputParams.Add("@UserName", RoleID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetProjectListFromName", dcInputParams, Nothing)

    End Function
    Public Function GetMaterialList(ByVal Material As String, ByVal MatLib As Integer) As DataSet


        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()

        dcInputParams.Add("@Material_Name", Material)
        dcInputParams.Add("@Lib_No", MatLib)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetMaterialListFromName", dcInputParams, Nothing)

    End Function

    Public Function GetLabourList(ByVal Labour As String, ByVal Lib_No As Integer) As DataSet


        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@labour_Name", Labour)
        dcInputParams.Add("@LibNo", Lib_No)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetLabourList", dcInputParams, Nothing)
    End Function


    Public Function GetLabourListCategoryAndProjectWise(ByVal Labour As String, ByVal LibID As Integer, ByVal CatId As Integer) As DataSet


        Dim dcInputParams As Dictionary(Of String, Object)
        dcInputParams = New Dictionary(Of String, Object)()
        dcInputParams.Add("@LibNo", LibID)
        dcInputParams.Add("@CatNo", CatId)
        dcInputParams.Add("@labour_Name", Labour)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetLabourListFromLabourCategory", dcInputParams, Nothing)

    End Function

    Public Function GetEquipmentList(ByVal Equipment As String, ByVal Lib_No As Integer) As DataSet

        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@Equip_Name", Equipment)
        dcInputParams.Add("@LibNo", Lib_No)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetEquipLibrary", dcInputParams, Nothing)
    End Function

    ''' <summary>
    ''' TaskType is forwarded as-is; its values have meaning only inside SP_Web_GetTaskLibList.
    ''' </summary>
    Public Function GetTaskList(ByVal Task As String, ByVal Lib_No As Integer, ByVal TaskType As Integer) As DataSet

        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@Task_Name", Task)
        dcInputParams.Add("@LibNo", Lib_No)
        dcInputParams.Add("@TaskType", TaskType)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetTaskLibList", dcInputParams, Nothing)
    End Function
    Public Function GetWBSTaskList(ByVal Task As String, ByVal Proj_No As Integer, ByVal TaskType As Integer) As DataSet

        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@Task_Name", Task)
        dcInputParams.Add("@ProjNo", Proj_No)
        dcInputParams.Add("@TaskType", TaskType)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetWBSTaskList", dcInputParams, Nothing)
    End Function

    Public Function MaterialListCategoryWise(ByVal Material As String, ByVal MatLib As Integer, ByVal MatCatId As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@Material_Name", Material)
        dcInputParams.Add("@MCat1_Id", MatCatId)
        dcInputParams.Add("@Lib_No", MatLib)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetMaterialList_Categorywise", dcInputParams, Nothing)
    End Function
    ''' <summary>
    ''' Combines project, library and labour name filters in one call to Sp_Web_GetAllLabourList.
    ''' </summary>
    Public Function GetAllLabourList(ByVal strLabourName As String, ByVal intProjectId As Integer, ByVal intLibNo As Integer) As DataSet
        Dim dcInputParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)()
        dcInputParams.Add("@ProjNo", intProjectId)
        dcInputParams.Add("@LibNo", intLibNo)
        dcInputParams.Add("@LabourName", strLabourName)
        Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetAllLabourList", dcInputParams, Nothing)
    End Function


End Class

Namespace My
    Partial Friend Class MyApplication
    End Class
End Namespace

Namespace My.Resources
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.Microsoft.VisualBasic.HideModuleName(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module Resources

        ''' <summary>
        ''' Stays Nothing until ResourceManager is first read, then holds the cached instance.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' Nothing unless Culture is set; the value is stored here and returned by the getter.
        ''' </summary>
        Private resourceCulture As Global.System.Globalization.CultureInfo

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' ReferenceEquals checks for Nothing without invoking any equality overload, so
                ' the manager is built only on first use.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    ' Built into a local first and then assigned, so the field only ever points to
                    ' a fully constructed manager.
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZaltaZa.DataService.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                ' Returns whatever was last assigned, or Nothing if Culture has never been set.
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
    End Module
End Namespace

Namespace My
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' The shared instance is created once, wrapped by ApplicationSettingsBase.Synchronized,
        ''' and then handed to every caller.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        ''' <summary>
        ''' Every read returns the same synchronized instance created in the field initializer.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleName(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.ZaltaZa.DataService.My.MySettings
            Get
                ' My.Settings forwards to MySettings.Default, so both names reach the same object.
                Return Global.ZaltaZa.DataService.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
