' Holds one error record as plain get/set properties. ErrorLogRepository copies each one unchanged
' into the stored-procedure parameter of the same name.
Imports System


''' <summary>
''' Setters do no validation. Until assigned, the strings are Nothing, the ID is 0 and the date is
''' Date.MinValue, and the repository sends those defaults as they are.
''' </summary>
Public Class ErrorMessage

#Region "Fields"
    ''' <summary>
    ''' In InsertUpdateErrorLogging this value is both sent as input and read back as the method's
    ''' result.
    ''' </summary>
    Private _ErrorMessageID As Integer
    Private _ErrorMessageDescription As String

    Private _ProductName As String
    Private _ProductVersion As String

    Private _ModuleName As String
    Private _ModuleVersion As String

    Private _ErrorMessageDate As Date
    Private _ErrorHostAddress As String


#End Region

#Region "Properties"



    Public Property ErrorMessageID() As Integer
        Get
            Return _ErrorMessageID
        End Get
        Set(value As Integer)
            _ErrorMessageID = value
        End Set
    End Property

    Public Property ErrorMessageDescription() As String
        Get
            Return _ErrorMessageDescription
        End Get
        Set(value As String)
            _ErrorMessageDescription = value
        End Set
    End Property

    Public Property ProductName() As String
        Get
            Return _ProductName
        End Get
        Set(value As String)
            _ProductName = value
        End Set
    End Property

    Public Property ProductVersion() As String
        Get
            Return _ProductVersion
        End Get
        Set(value As String)
            _ProductVersion = value
        End Set
    End Property

    Public Property ModuleName() As String
        Get
            Return _ModuleName
        End Get
        Set(value As String)
            _ModuleName = value
        End Set
    End Property

    Public Property ModuleVersion() As String
        Get
            Return _ModuleVersion
        End Get
        Set(value As String)
            _ModuleVersion = value
        End Set
    End Property

    Public Property ErrorMessageDate() As Date
        Get
            Return _ErrorMessageDate
        End Get
        Set(value As Date)
            _ErrorMessageDate = value
        End Set
    End Property

    Public Property ErrorHostAddress() As String
        Get
            Return _ErrorHostAddress
        End Get
        Set(value As String)
            _ErrorHostAddress = value
        End Set
    End Property
#End Region


End Class
