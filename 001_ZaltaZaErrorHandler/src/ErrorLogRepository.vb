Public Class ErrorLogRepository
    Dim objSqlHelper As SQLHelper

    Sub New()
        ' Each instance owns one helper bound to the error-handler connection, and all three
        ' methods share it.
        objSqlHelper = New SQLHelper(PelnoZo.ErrorHandlerConnectionString)
    End Sub
    Public Function InsertUpdateErrorLog(ByVal objErrorDetails As ErrorMessage, ByVal userState As Object) As Boolean

        Dim strSPName As String = "SP_InsertUpdate_ErrorMessage"

        Dim attributes As New Dictionary(Of String, Object)()

        ' Keys must match the procedure's parameter names, and Dictionary.Add throws
        ' ArgumentException if the same name is added twice.
        attributes.Add("@ErrorMessageID", objErrorDetails.ErrorMessageID)
        attributes.Add("@ErrorMessageDescription", objErrorDetails.ErrorMessageDescription)

        attributes.Add("@ProductName", objErrorDetails.ProductName)
        attributes.Add("@ProductVersion", objErrorDetails.ProductVersion)

        attributes.Add("@ModuleName", objErrorDetails.ModuleName)
        attributes.Add("@ModuleVersion", objErrorDetails.ModuleVersion)
        attributes.Add("@ErrorHostAddress", objErrorDetails.ErrorHostAddress)

        attributes.Add("@ErrorMessageDate", objErrorDetails.ErrorMessageDate)

        objSqlHelper.ExecuteStoredProcedure(strSPName, attributes, Nothing)
        ' True comes back whenever the helper call finishes, so failures reach the caller only as
        ' exceptions.
        Return True
    End Function
    Public Function InsertUpdateErrorLogging(ByVal objErrorDetails As ErrorMessage, ByVal userState As Object) As Integer

        Dim strSPName As String = "SP_InsertUpdate_ErrorMessage"

        Dim attributes As New Dictionary(Of String, Object)()
        Dim outputVariables As New List(Of String)

        attributes.Add("@ErrorMessageID", objErrorDetails.ErrorMessageID)
        attributes.Add("@ErrorMessageDescription", objErrorDetails.ErrorMessageDescription)
        attributes.Add("@ProductName", objErrorDetails.ProductName)
        attributes.Add("@ProductVersion", objErrorDetails.ProductVersion)
        attributes.Add("@ModuleName", objErrorDetails.ModuleName)
        attributes.Add("@ModuleVersion", objErrorDetails.ModuleVersion)
        attributes.Add("@ErrorHostAddress", objErrorDetails.ErrorHostAddress)
        attributes.Add("@ErrorMessageDate", objErrorDetails.ErrorMessageDate)

        ' Listing the ID as an output lets the procedure's value for that parameter return to this
        ' method.
        outputVariables.Add("@ErrorMessageID")

        objSqlHelper.ExecuteStoredProcedure(strSPName, attributes, outputVariables)
        ' The ID is read from the same dictionary after the call, so the result depends on the
        ' helper writing outputs back. Otherwise the input ID is returned. A DBNull value or
        ' non-numeric text makes Convert.ToInt32 throw FormatException.
        If attributes.ContainsKey("@ErrorMessageID") Then
            Dim LogID As String = attributes("@ErrorMessageID").ToString()
            Return Convert.ToInt32(LogID)
        End If



        Return 0

    End Function
    Public Function GetErrorLogDetails(moduleName As String, ErrorMessageID As Integer, fromdate As Date, todate As Date, moduleVersion As String, ErrorMessage As String) As System.Data.DataTable
        Dim strSPName As String = "SP_GetErrorLog"

        Dim attributes As New Dictionary(Of String, Object)()

        attributes.Add("@ModuleName", moduleName)
        attributes.Add("@ErrorMessageID", ErrorMessageID)

        attributes.Add("@FromDate", fromdate)
        attributes.Add("@ToDate", todate)
        attributes.Add("@ModuleVersion", moduleVersion)

        attributes.Add("@ErrorMessage", ErrorMessage)

        Dim userDetails As DataSet = objSqlHelper.GetMultipleResultSets(strSPName, attributes, Nothing)
        ' Only the first result set is returned, and this throws if the procedure yields none.
        Return userDetails.Tables(0)
    End Function

End Class
