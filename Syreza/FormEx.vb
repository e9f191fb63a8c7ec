''' <summary>
''' Base of a main window that can show a tray icon: NotifyIcon chooses whether the icon shows, and
''' NotifyIconMenu is the menu the icon opens.
''' </summary>
Public Class FormEx
    Inherits Form

    Public Enum TaskIconType
        None
        Alert
    End Enum

    Private _NotifyIcon As TaskIconType = TaskIconType.None
    Friend WithEvents niTaskTray As New System.Windows.Forms.NotifyIcon

    ''' <summary>Alert shows the tray icon with the form's icon and title; None hides it.</summary>
    Public Property NotifyIcon As TaskIconType
        Get
            Return _NotifyIcon
        End Get
        Set(ByVal Value As TaskIconType)
            _NotifyIcon = Value
            niTaskTray.Icon = Me.Icon
            niTaskTray.Text = Microsoft.VisualBasic.Left(Me.Text, 63)
            niTaskTray.Visible = (Value <> TaskIconType.None)
        End Set
    End Property

    Public Property NotifyIconMenu As ContextMenuStrip
        Get
            Return niTaskTray.ContextMenuStrip
        End Get
        Set(ByVal Value As ContextMenuStrip)
            niTaskTray.ContextMenuStrip = Value
        End Set
    End Property

    Private Sub FormEx_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        niTaskTray.Visible = False
        niTaskTray.Dispose()
    End Sub

End Class
