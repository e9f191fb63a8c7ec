''' <summary>
''' Keeps what the clipboard holds (every format) so that it can be put back after the clipboard
''' was used for something else.
''' </summary>
Public Class ClipBoardEx

    Private _Data As DataObject = Nothing

    Public Sub Get_Data()
        Dim oData As IDataObject = Clipboard.GetDataObject
        _Data = New DataObject
        If oData Is Nothing Then Exit Sub
        For Each sFormat As String In oData.GetFormats(False)
            _Data.SetData(sFormat, oData.GetData(sFormat, False))
        Next
    End Sub

    ''' <summary>Puts back what Get_Data kept; an empty clipboard is left empty.</summary>
    Public Sub Set_Data()
        If _Data Is Nothing Then Exit Sub
        If _Data.GetFormats.Length = 0 Then
            Clipboard.Clear()
        Else
            Clipboard.SetDataObject(_Data, True)
        End If
    End Sub

End Class
