''' <summary>
''' Base of the option dialogs (FormViewOption, FormOraclePath): OK raises FormClose_Save and
''' closes the form unless a handler sets Cancel; Cancel closes it without saving.
''' </summary>
Public Class FormOption
    Inherits Form

    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    ''' <summary>
    ''' Every handler sees the same Cancel variable, so a later handler can reset one set by an
    ''' earlier handler.
    ''' </summary>
    Public Event FormClose_Save(ByVal sender As Object, ByVal e As EventArgs, ByRef Cancel As Boolean)

    Public Sub New()
        btnOK = New Button With {.Name = "btnOK", .Text = "OK", .Size = New Size(75, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        btnCancel = New Button With {.Name = "btnCancel", .Text = "キャンセル", .Size = New Size(75, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        ' Esc clicks btnCancel, so it also closes with Cancel and never raises FormClose_Save.
        Me.CancelButton = btnCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim bCancel As Boolean = False
        RaiseEvent FormClose_Save(Me, e, bCancel)
        ' DialogResult is still None here, so the form stays open with its inputs intact.
        If bCancel Then Exit Sub
        ' Setting DialogResult alone closes only a modal form; Close also ends a modeless one.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
