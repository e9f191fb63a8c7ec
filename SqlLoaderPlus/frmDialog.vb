' Provides a progress dialog whose stop button asks for confirmation before asking Form1's bgwMake
' to cancel.
Imports Syreza

Public Class frmDialog
#Region "イベント"

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            Dim iMsg As Microsoft.VisualBasic.MsgBoxResult

            iMsg = MsgBox("処理を中断しますか？", vbYesNo + vbQuestion, C_Title)

            If iMsg = vbYes Then
                ' Any exception raised here is handed to Err_Exception rather than escaping the
                ' click handler.
                Form1.bgwMake.CancelAsync()
            End If
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    Private Sub frmDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Because the range is 0 to 100, any value assigned to ProgressBar1.Value must stay
            ' within it, or WinForms throws.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

#End Region
End Class
