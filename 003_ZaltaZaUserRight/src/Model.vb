''' <summary>
''' Defines two data holder classes, CategoryRight and UserRight, whose public properties each read
''' and write one private backing field with no validation, conversion or side effects. Callers fill
''' an instance by setting properties and read the same values back, and the two classes share no
''' state and need no call order.
''' </summary>
Public Class CategoryRight
    ''' <summary>
    ''' Dim in a class body declares private fields, so these are reachable only through the
    ''' properties below.
    ''' </summary>
    Dim Cat_Id As Integer
    Dim Menu_Name As String
    Dim Permission As String
    Dim Menu As String
    Public Property CatId() As Integer
        Get
            Return Cat_Id
        End Get
        Set(ByVal Value As Integer)
            Cat_Id = Value
        End Set
    End Property
    Public Property MenuName() As String
        Get
            Return Menu_Name
        End Get
        Set(ByVal Value As String)
            Menu_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds text rather than a Boolean, and the value is kept exactly as assigned, with no
    ''' parsing.
    ''' </summary>
    Public Property IsPermission() As String
        Get
            Return Permission
        End Get
        Set(ByVal Value As String)
            Permission = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by its own field, so setting MenuDetail leaves MenuName unchanged.
    ''' </summary>
    Public Property MenuDetail() As String
        Get
            Return Menu
        End Get
        Set(ByVal Value As String)
            Menu = Value
        End Set
    End Property

End Class

Public Class UserRight
    ''' <summary>
    ''' Until set, the Integer fields read as 0 and the String fields as Nothing.
    ''' </summary>
    Private UserRight_Id As Integer
    Private PCUser_Id As String
    Private Right_Type As Integer
    Private Right_Id As Integer
    Private Is_Right As Integer
    Private intstatus As Integer
    Private strRemark As String

    Public Property UserRightId() As Integer
        Get
            Return UserRight_Id
        End Get
        Set(ByVal Value As Integer)
            UserRight_Id = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other ids this one is a String, stored unchanged.
    ''' </summary>
    Public Property PCUserId() As String
        Get
            Return PCUser_Id
        End Get
        Set(ByVal Value As String)
            PCUser_Id = Value
        End Set
    End Property
    Public Property RightType() As Integer
        Get
            Return Right_Type
        End Get
        Set(ByVal Value As Integer)
            Right_Type = Value
        End Set
    End Property
    Public Property RightId() As Integer
        Get
            Return Right_Id
        End Get
        Set(ByVal Value As Integer)
            Right_Id = Value
        End Set
    End Property
    ''' <summary>
    ''' IsRight and Status accept any Integer, because no range is checked here.
    ''' </summary>
    Public Property IsRight() As Integer
        Get
            Return Is_Right
        End Get
        Set(ByVal Value As Integer)
            Is_Right = Value
        End Set
    End Property
    Public Property Status() As Integer
        Get
            Return intstatus
        End Get
        Set(ByVal Value As Integer)
            intstatus = Value
        End Set
    End Property
    Public Property Remark() As String
        Get
            Return strRemark
        End Get
        Set(ByVal Value As String)
            strRemark = Value
        End Set
    End Property
End Class
