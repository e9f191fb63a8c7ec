''' <summary>
''' Holds five string settings in plain read/write properties, each backed by its own private field
''' and returned exactly as last set, with no checks, defaults or conversion. Any value never
''' assigned stays Nothing, so callers must test for that before use.
''' </summary>
Public Class OraclePath
    Private _INI As String
    Public Property INI() As String
        Get
            Return _INI
        End Get
        Set(ByVal Value As String)
            _INI = Value
        End Set
    End Property
    Private _SqlPlus As String
    Public Property SqlPlus() As String
        Get
            Return _SqlPlus
        End Get
        Set(ByVal Value As String)
            _SqlPlus = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from SqlPlus, so setting one never changes the other.
    ''' </summary>
    Private _SqlPlusW As String
    Public Property SqlPlusW() As String
        Get
            Return _SqlPlusW
        End Get
        Set(ByVal Value As String)
            _SqlPlusW = Value
        End Set
    End Property
    Private _SqlLoader As String
    Public Property SqlLoader() As String
        Get
            Return _SqlLoader
        End Get
        Set(ByVal Value As String)
            _SqlLoader = Value
        End Set
    End Property
    Private _TnsNamesOra As String
    Public Property TnsNamesOra() As String
        Get
            Return _TnsNamesOra
        End Get
        Set(ByVal Value As String)
            _TnsNamesOra = Value
        End Set
    End Property
End Class
