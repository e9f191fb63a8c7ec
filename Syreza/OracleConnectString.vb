''' <summary>
''' Holds four strings (name, user, password and host) that all start as empty strings; the setters
''' store values unchanged and unchecked, so Nothing can still be assigned.
''' </summary>
Public Class OracleConnectString
    Private _Name As String = ""
    Private _User As String = ""
    Private _Pass As String = ""
    Private _Host As String = ""


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property User() As String
        Get
            Return _User
        End Get
        Set(ByVal Value As String)
            _User = Value
        End Set
    End Property
    Public Property Pass() As String
        Get
            Return _Pass
        End Get
        Set(ByVal Value As String)
            _Pass = Value
        End Set
    End Property
    Public Property Host() As String
        Get
            Return _Host
        End Get
        Set(ByVal Value As String)
            _Host = Value
        End Set
    End Property

    ''' <summary>
    ''' Resets every field to the same empty value used by the initializers, so a cleared instance
    ''' reads the same as a newly created one.
    ''' </summary>
    Public Sub Clear()
        _Name = ""
        _User = ""
        _Pass = ""
        _Host = ""
    End Sub

End Class
