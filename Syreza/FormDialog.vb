''' <summary>
''' Base of the dialogs (FormOracle, FormView): raises KeyDown_Enter when Enter is pressed anywhere
''' in the form.
''' </summary>
Public Class FormDialog
    Inherits Form

    Public Event KeyDown_Enter(ByVal sender As Object, ByVal e As KeyEventArgs)

    Public Sub New()
        Me.KeyPreview = True
    End Sub

    Private Sub FormDialog_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then RaiseEvent KeyDown_Enter(Me, e)
    End Sub

End Class
