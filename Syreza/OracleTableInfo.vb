''' <summary>
''' Groups a table name, a column name and seven further values in read/write properties over
''' private fields, stored as assigned with no validation and no cross-checks between them, such as
''' between NotNULL and Data_Default.
''' </summary>
Public Class OracleTableInfo
    ''' <summary>
    ''' This Integer starts at 0, so an instance whose No was never set looks the same as one set to
    ''' 0.
    ''' </summary>
    Private _No As Integer
    Public Property No() As Integer
        Get
            Return _No
        End Get
        Set(ByVal Value As Integer)
            _No = Value
        End Set
    End Property
    Private _TableName As String
    Public Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal Value As String)
            _TableName = Value
        End Set
    End Property
    Private _ColumnName As String
    Public Property ColumnName() As String
        Get
            Return _ColumnName
        End Get
        Set(ByVal Value As String)
            _ColumnName = Value
        End Set
    End Property
    Private _Data_Type As String
    Public Property Data_Type() As String
        Get
            Return _Data_Type
        End Get
        Set(ByVal Value As String)
            _Data_Type = Value
        End Set
    End Property
    Private _Comments As String
    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal Value As String)
            _Comments = Value
        End Set
    End Property
    ''' <summary>
    ''' Held as text rather than a number, so nothing is parsed or range-checked here; callers
    ''' needing arithmetic must convert it and handle Nothing or non-numeric text.
    ''' </summary>
    Private _Data_Length As String
    Public Property Data_Length() As String
        Get
            Return _Data_Length
        End Get
        Set(ByVal Value As String)
            _Data_Length = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False when never assigned.
    ''' </summary>
    Private _NotNULL As Boolean
    Public Property NotNULL() As Boolean
        Get
            Return _NotNULL
        End Get
        Set(ByVal Value As Boolean)
            _NotNULL = Value
        End Set
    End Property
    Private _Data_Default As String
    Public Property Data_Default() As String
        Get
            Return _Data_Default
        End Get
        Set(ByVal Value As String)
            _Data_Default = Value
        End Set
    End Property
    ''' <summary>
    ''' A String rather than a Boolean, stored exactly as given.
    ''' </summary>
    Private _PrimaryKey As String
    Public Property PrimaryKey() As String
        Get
            Return _PrimaryKey
        End Get
        Set(ByVal Value As String)
            _PrimaryKey = Value
        End Set
    End Property
End Class
