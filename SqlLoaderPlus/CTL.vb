Option Strict Off

''' <summary>
''' Plain holder of three auto-implemented string properties, each Nothing until assigned.
''' </summary>
Public Class CTL

    Public Property ColumnName() As String
    Public Property ColumnType() As String
    Public Property ToDate() As String

End Class
