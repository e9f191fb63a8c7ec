''' <summary>
''' Pairs a Name with a Comment in two plain read/write String properties; both stay Nothing until
''' assigned and are returned unchanged.
''' </summary>
Public Class OracleTables
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Private _Comment As String
    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(ByVal Value As String)
            _Comment = Value
        End Set
    End Property
End Class
