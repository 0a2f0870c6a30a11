' Wraps document, sales and purchase document-log, and user-log stored procedures behind one
' shared SQLHelper built from PelnoZo.AdminConnectionString. Each method packs its arguments into
' a dictionary keyed by stored-procedure parameter name and hands it to the helper; every method
' except the two user-log ones also adds the caller's GUID integer. Save methods that need a
' generated key name an output parameter and then read it back from that same dictionary, so the
' returned key depends on the helper writing output values into it. Read methods return the
' DataSet the helper builds from the procedure's result sets.
Imports System
Imports System.Data
Imports System.Data.SqlClient


Public Class DocumentManagementRepository
    'Used for SqlHelper
    Private objSqlHelper As New SQLHelper(PelnoZo.AdminConnectionString)

    ''' <summary>
    ''' DocParam is positional: items 0 to 4 become Doc_Id, DocType_Id, Doc_Ref, Location and
    ''' Remark, passed as strings with no conversion here. A list shorter than five items throws
    ''' ArgumentOutOfRangeException before any database call.
    ''' </summary>
    Public Function SaveDocument(ByVal DocParam As List(Of String), ByVal GUID As Integer) As Integer

        Dim strStoredProcedure As String = "SP_Documents_InsertUpdate_And_GetMax_DocId"

        Dim paramOutput As New List(Of String)

        Dim paramValues As New Dictionary(Of String, Object)

        paramValues.Add("@Doc_Id", DocParam(0))
        paramValues.Add("@DocType_Id", DocParam(1))
        paramValues.Add("@Doc_Ref", DocParam(2))
        paramValues.Add("@Location", DocParam(3))
        paramValues.Add("@Remark", DocParam(4))

        ' Seeds the output parameter with 0. Listing it in paramOutput below is what marks it for
        ' read-back.
        paramValues.Add("@New_Doc_Id", 0)

        paramValues.Add("@GUID", GUID)
        paramOutput.Add("@New_Doc_Id")


        objSqlHelper.ExecuteStoredProcedure(strStoredProcedure, paramValues, paramOutput)

        ' Reads the value the procedure returned through @New_Doc_Id. If the helper leaves the
        ' entry untouched, the seeded 0 comes back instead.
        Return CInt(paramValues("@New_Doc_Id"))
    End Function
    Public Function RemoveDocument(ByVal intDocId As Integer, ByVal GUID As Integer) As Integer

        Dim strStoredProcedure As String = "Sp_Delete_Document"

        Dim paramValues As New Dictionary(Of String, Object)
        paramValues.Add("@Doc_Id", intDocId)
        paramValues.Add("@GUID", GUID)

        ' The helper's return value is passed through unchanged. Nothing for the output list means
        ' no parameter is read back.
        Return objSqlHelper.ExecuteStoredProcedure(strStoredProcedure, paramValues, Nothing)
    End Function
    ''' <summary>
    ''' Looks documents up by type name as text plus a numeric reference. GetPurchaseDocumentDetails
    ''' uses a numeric type id instead.
    ''' </summary>
    Public Function GetDocumentDetails(ByVal strDocType As String, ByVal intDocRef As Integer, ByVal GUID As Integer) As DataSet
        Dim _storedprocedure As String = "SP_GetDocumentDetails"
        Dim _parameters_values As New Dictionary(Of String, Object)
        _parameters_values.Add("@Doc_Type", strDocType)
        _parameters_values.Add("@Doc_Ref", intDocRef)

        _parameters_values.Add("@GUID", GUID)

        Return objSqlHelper.GetMultipleResultSets(_storedprocedure, _parameters_values, Nothing)

    End Function
    Public Function GetDocumentPath(ByVal intDocTypeId As Integer, ByVal GUID As Integer) As DataSet
        Dim _storedprocedure As String = "SP_GetDocumentPath"
        Dim _parameters_values As New Dictionary(Of String, Object)
        _parameters_values.Add("@docType_Id", intDocTypeId)

        _parameters_values.Add("@GUID", GUID)

        Return objSqlHelper.GetMultipleResultSets(_storedprocedure, _parameters_values, Nothing)

    End Function
    ''' <summary>
    ''' Expects eleven positional items. Items 0, 1, 2 and 8 go through Convert.ToInt32, so text
    ''' such as "abc" throws FormatException while a Nothing item becomes 0. The other items stay
    ''' strings, including the upload date.
    ''' </summary>
    Public Function SaveSalesDocumentInsertUpdate(ByVal DocParam As List(Of String), ByVal GUID As Integer) As Integer
        Dim strStoredProcedure As String = "SP_Document_Log_InsertUpdate"

        Dim paramOutput As New List(Of String)

        Dim paramValues As New Dictionary(Of String, Object)
        paramValues.Add("@Sr_No", Convert.ToInt32(DocParam(0)))
        paramValues.Add("@Entity_Type", Convert.ToInt32(DocParam(1)))
        paramValues.Add("@Entity_Id", Convert.ToInt32(DocParam(2)))
        paramValues.Add("@Remark", DocParam(3))
        paramValues.Add("@Original_File_Name", DocParam(4))
        paramValues.Add("@Uploaded_File_Name", DocParam(5))
        paramValues.Add("@Upload_Date", DocParam(6))
        paramValues.Add("@Uploaded_By", DocParam(7))
        paramValues.Add("@Status", Convert.ToInt32(DocParam(8)))
        paramValues.Add("@Document_Type", DocParam(9))
        paramValues.Add("@Comp_Name", DocParam(10))
        paramValues.Add("@GUID", GUID)
        ' @Sr_No is both input and output. The value sent from DocParam(0), for example "0", is
        ' replaced in the dictionary by whatever the procedure writes back.
        paramOutput.Add("@Sr_No")
        objSqlHelper.ExecuteStoredProcedure(strStoredProcedure, paramValues, paramOutput)

        ' Returns the serial number from the dictionary after the call, not the value originally
        ' passed in.
        Return Convert.ToInt32(paramValues("@Sr_No"))

    End Function
    ''' <summary>
    ''' Filters on entity type, entity id and document type text. All three are passed straight
    ''' through to the procedure.
    ''' </summary>
    Public Function GetSalesDocumentDetails(ByVal intEntityType As Integer, ByVal intEntityId As Integer, ByVal strDocType As String, ByVal GUID As Integer) As DataSet
        Dim _storedprocedure As String = "SP_Web_GetSalesDocumentDetails"
        Dim _parameters_values As New Dictionary(Of String, Object)
        _parameters_values.Add("@Entity_Type", intEntityType)
        _parameters_values.Add("@Entity_Id", intEntityId)
        _parameters_values.Add("@Document_Type", strDocType)
        _parameters_values.Add("@GUID", GUID)

        Return objSqlHelper.GetMultipleResultSets(_storedprocedure, _parameters_values, Nothing)

    End Function


    Public Function GetPurchaseDocumentDetails(ByVal intDocTypeId As Integer, ByVal intDocRef As Integer, ByVal GUID As Integer) As DataSet
        Dim _storedprocedure As String = "SP_GetPurchaseDocumentDetails"
        Dim _parameters_values As New Dictionary(Of String, Object)
        _parameters_values.Add("@DocType_Id", intDocTypeId)
        _parameters_values.Add("@Doc_Ref", intDocRef)
        _parameters_values.Add("@GUID", GUID)

        Return objSqlHelper.GetMultipleResultSets(_storedprocedure, _parameters_values, Nothing)

    End Function
    ''' <summary>
    ''' Uses the same five positional items as SaveDocument but a different procedure and no output
    ''' parameter. Callers therefore get only the helper's result, not a new document id.
    ''' </summary>
    Public Function SavePurchaseDocumentInsertUpdate(ByVal DocParam As List(Of String), ByVal GUID As Integer) As Integer
        Dim strStoredProcedure As String = "SP_Documents_InsertUpdate"

        Dim paramValues As New Dictionary(Of String, Object)
        paramValues.Add("@Doc_Id", DocParam(0))
        paramValues.Add("@DocType_Id", DocParam(1))
        paramValues.Add("@Doc_Ref", DocParam(2))
        paramValues.Add("@Location", DocParam(3))
        paramValues.Add("@Remark", DocParam(4))
        paramValues.Add("@GUID", GUID)
        Return objSqlHelper.ExecuteStoredProcedure(strStoredProcedure, paramValues, Nothing)
    End Function

    ''' <summary>
    ''' Inserts a user log through the SP_UserLogs_Insert stored procedure
    ''' </summary>
    Public Function UserLogsInsert(ByVal DocParam As List(Of String)) As Integer
        ' Needs four items: user, company, module and application version. No GUID is sent, unlike
        ' the document methods.
        Dim strStoredProcedure As String = "SP_UserLogs_Insert"
        Dim paramValues As New Dictionary(Of String, Object)
        paramValues.Add("@User_Name", DocParam(0))
        paramValues.Add("@Comp_Name", DocParam(1))
        paramValues.Add("@Module_Name", DocParam(2))
        paramValues.Add("@AppVer", DocParam(3))
        Return objSqlHelper.ExecuteStoredProcedure(strStoredProcedure, paramValues, Nothing)
    End Function
    ''' <summary>
    ''' Records the sign-out of a user log through the SP_UserLogs_Logout stored procedure
    ''' </summary>
    Public Function UserLogsLogout(ByVal DocParam As List(Of String)) As Integer
        Dim strStoredProcedure As String = "SP_UserLogs_Logout"
        Dim paramValues As New Dictionary(Of String, Object)
        ' DocParam needs three items, the first three of UserLogsInsert's.
        paramValues.Add("@User_Name", DocParam(0))
        paramValues.Add("@Comp_Name", DocParam(1))
        paramValues.Add("@Module_Name", DocParam(2))
        ' Sends no version item, so a list with a fourth item simply has it ignored.
        Return objSqlHelper.ExecuteStoredProcedure(strStoredProcedure, paramValues, Nothing)
    End Function
End Class
