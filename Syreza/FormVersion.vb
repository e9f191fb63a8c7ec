''' <summary>
''' Version and registration form: shows the title, the version and the trial limit or the
''' registration, and takes a user name and registration key. It checks no key itself: the caller
''' reads User and Pass after ShowDialog.
''' </summary>
Public Class FormVersion
    Inherits Form

    Public Property Title As String = ""
    Public Property Version As String = ""
    ''' <summary>0 = フリー, 1 = カンパ, 2 = シェア.</summary>
    Public Property SoftType As Integer
    Public Property Regist As Boolean
    Public Property User As String = ""
    Public Property Pass As String = ""
    Public Property RegistSoft As String = ""
    Public Property Limit As String = ""

    Friend WithEvents lblTitle As New Label With {.Location = New Point(12, 12), .Size = New Size(296, 20)}
    Friend WithEvents lblVersion As New Label With {.Location = New Point(12, 40), .Size = New Size(296, 16)}
    Friend WithEvents lblLimit As New Label With {.Location = New Point(12, 60), .Size = New Size(296, 16)}
    Friend WithEvents txtUser As New TextBox With {.Location = New Point(100, 88), .Size = New Size(208, 19), .Name = "txtUser"}
    Friend WithEvents txtPass As New TextBox With {.Location = New Point(100, 112), .Size = New Size(208, 19), .Name = "txtPass"}
    Friend WithEvents btnRegist As New Button With {.Location = New Point(152, 140), .Size = New Size(75, 23), .Text = "登録(&R)"}
    Friend WithEvents btnClose As New Button With {.Location = New Point(233, 140), .Size = New Size(75, 23), .Text = "閉じる(&C)"}

    Public Sub New()
        Me.Text = "バージョン情報"
        Me.ClientSize = New Size(320, 172)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.CancelButton = btnClose
        Me.Controls.AddRange(New Control() {lblTitle, lblVersion, lblLimit, txtUser, txtPass, btnRegist, btnClose, _
            New Label With {.Location = New Point(12, 91), .AutoSize = True, .Text = "ユーザー名"}, _
            New Label With {.Location = New Point(12, 115), .AutoSize = True, .Text = "レジストキー"}})
    End Sub

    ''' <summary>Each time the form is shown, the labels and boxes show the current values.</summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If Me.Visible Then
            lblTitle.Text = _Title
            lblVersion.Text = "Version " & _Version & "  " & Choose(_SoftType + 1, "フリーウェア", "カンパウェア", "シェアウェア")
            If _Regist Then
                lblLimit.Text = "登録ユーザー: " & _User
            Else
                lblLimit.Text = "試用期限: " & _Limit
            End If
            txtUser.Text = _User
            txtPass.Text = _Pass
            txtUser.Enabled = Not _Regist
            txtPass.Enabled = Not _Regist
            btnRegist.Enabled = Not _Regist
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub btnRegist_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegist.Click
        _User = txtUser.Text.Trim
        _Pass = txtPass.Text.Trim
        bEntry = True
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>Closing an unregistered form without 登録 hands back no entry.</summary>
    Private Sub FormVersion_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not _Regist AndAlso Not bEntry Then
            _User = ""
            _Pass = ""
        End If
        bEntry = False
    End Sub

    Private bEntry As Boolean = False

End Class
