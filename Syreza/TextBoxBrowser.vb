' Combines a path text box and a browse button into one control that picks either a file or a
' folder, as set by DropType. The user can type the path, drop it, or choose it in a dialog. Every
' route ends by writing txtPath.Text, which fires txtPath_TextChanged. That handler checks whether
' the path exists, sets _IsPathError, tints the box with ErrorColor and then raises this control's
' own TextChanged. Enabled and the text handler share _IsPathError and _ErrorColor, so each of
' them recomputes the tint. The inner text box's click, focus and key events are raised again with
' this control as sender.
Imports System.Windows.Forms

Public Class TextBoxBrowser

    ''' <summary>
    ''' Decides whether the path must name an existing file or an existing folder; dropping,
    ''' checking and browsing all branch on it.
    ''' </summary>
    Enum tDrop
        File
        Folder
    End Enum

    Dim _DropType As tDrop = tDrop.File
    Dim _FileDrop As Boolean = True
    ''' <summary>
    ''' A "|"-separated list of extensions without the dot, such as "txt|csv", or exactly "*" to
    ''' accept any file.
    ''' </summary>
    Dim _FileDropFilter As String = "*"
    Dim _FileDialogTitle As String = "ファイル選択"
    Dim _FolderDialogTitle As String = "フォルダ選択"
    ''' <summary>
    ''' Passed unchanged to OpenFileDialog1.Filter, so it uses the dialog's "description|pattern"
    ''' pairs, unlike FileDropFilter.
    ''' </summary>
    Dim _DialogFilter As String = "All files (*.*)|*.*"
    ''' <summary>
    ''' Start folder for the dialogs when the current text names no existing file or folder.
    ''' </summary>
    Dim _DialogInitDir As String = "C:\"
    ''' <summary>
    ''' Nothing here is Color.Empty, and the code compares against Nothing, so no error tint appears
    ''' until a color is set.
    ''' </summary>
    Dim _ErrorColor As Color = Nothing
    ''' <summary>
    ''' Written only by txtPath_TextChanged; it stays False while the control is disabled or the
    ''' text is empty.
    ''' </summary>
    Dim _IsPathError As Boolean = False
    Dim _Enabled As Boolean = True

    '拡張
    Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' These delegates type the events declared at the end of the class, which pass this control as
    ''' sender instead of the inner text box.
    ''' </summary>
    Public Delegate Sub DoubleClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub GotFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Delegate Sub KeyPressEventHandler(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Public Delegate Sub KeyUpEventHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Delegate Sub LostFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub TextChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)


    ''' <summary>
    ''' Reads and writes go straight to the inner text box, so setting Text runs the same existence
    ''' check as typing.
    ''' </summary>
    <System.ComponentModel.Description("Text")> _
    <System.ComponentModel.Category("CustomPropaty")> _
    Public Overrides Property Text As String
        Get
            Return txtPath.Text
        End Get
        Set(value As String)
            txtPath.Text = value
        End Set
    End Property


    Public Property Enabled As Boolean
        Set(value As Boolean)
            _Enabled = value


            txtPath.Enabled = _Enabled
            btnBrowser.Enabled = _Enabled
            ' Clearing the tint first means a disabled control never shows the error color. The
            ' flag is not recomputed here, and text changed while disabled leaves it False, so
            ' re-enabling shows no tint until the text changes again.
            txtPath.BackColor = Nothing
            If _Enabled And _IsPathError And _ErrorColor <> Nothing Then txtPath.BackColor = _ErrorColor

        End Set
        Get
            Return _Enabled
        End Get
    End Property

    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("パスがエラーかどうか")> _
    Public ReadOnly Property IsPathError As Boolean
        Get
            Return _IsPathError
        End Get
    End Property

    <System.ComponentModel.Category("CustomPropaty")> _
     <System.ComponentModel.Description("ドロップする種類")> _
     Public Property DropType As tDrop
        Set(value As tDrop)
            _DropType = value
        End Set
        Get
            Return _DropType
        End Get
    End Property

    <System.ComponentModel.Description("ファイルドロップを有効にする")> _
    <System.ComponentModel.Category("CustomPropaty")> _
    Public Property FileDrop As Boolean
        Get
            Return _FileDrop
        End Get
        Set(value As Boolean)
            _FileDrop = value
            ' AllowDrop decides whether drag events reach the handlers below; _FileDrop is also
            ' checked inside them.
            txtPath.AllowDrop = _FileDrop
        End Set
    End Property

    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("ファイルドロップの拡張子フィルタ")> _
    Public Property FileDropFilter As String
        Get
            Return _FileDropFilter
        End Get
        Set(value As String)
            _FileDropFilter = value
        End Set
    End Property

    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("ダイアログのフィルタ")> _
    Public Property DialogFilter As String
        Get
            Return _DialogFilter
        End Get
        Set(value As String)
            _DialogFilter = value
        End Set
    End Property

    <System.ComponentModel.Description("ファイルダイアログのタイトル")> _
    <System.ComponentModel.Category("CustomPropaty")> _
    Public Property FileDialogTitle As String
        Get
            Return _FileDialogTitle
        End Get
        Set(value As String)
            _FileDialogTitle = value
        End Set
    End Property

    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("フォルダダイアログのタイトル")> _
    Public Property FolderDialogTitle As String
        Get
            Return _FolderDialogTitle
        End Get
        Set(value As String)
            _FolderDialogTitle = value
        End Set
    End Property

    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("ダイアログの初期パス")> _
    Public Property DialogInitDir As String
        Get
            Return _DialogInitDir
        End Get
        Set(value As String)
            _DialogInitDir = value
        End Set
    End Property

    <System.ComponentModel.Description("ファイルが存在しない場合の背景色")> _
    <System.ComponentModel.Category("CustomPropaty")> _
    Public Property ErrorColor As Color
        Get
            Return _ErrorColor
        End Get
        Set(value As Color)
            _ErrorColor = value
        End Set
    End Property

    Private Sub txtPath_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles txtPath.DragDrop
        Dim TempCursor As Cursor = Me.Cursor
        Try
            If _FileDrop Then

                ' Only the first dropped path is used; any others are ignored.
                Dim buff() As String = CType(e.Data.GetData("FileDrop", False), String())
                ' "txt|csv" becomes {"txt", "csv"}; "*" becomes {"*"} but is handled separately
                ' below.
                Dim filter() As String = Split(_FileDropFilter, "|")


                Me.Cursor = Cursors.WaitCursor
                If _DropType = tDrop.File Then
                    If My.Computer.FileSystem.FileExists(buff(0)) Then
                        ' Only the exact string "*" turns filtering off; a "*" inside a list such
                        ' as "txt|*" is compared as the extension ".*".
                        If _FileDropFilter = "*" Then
                            txtPath.Text = buff(0)
                        Else
                            For Idx As Integer = 0 To filter.Length - 1
                                ' Case-insensitive match of the file's extension against each
                                ' entry with a dot added. For C:\a\data.CSV with filter "txt|csv",
                                ' ".CSV" equals UCase(".csv") on the second entry, so the path is
                                ' taken. A file without an extension has Extension "" and never
                                ' matches.
                                If UCase(My.Computer.FileSystem.GetFileInfo(buff(0)).Extension) = UCase("." & filter(Idx)) Then
                                    txtPath.Text = buff(0)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Else
                    ' In folder mode a dropped file fails this test, and the text keeps its old
                    ' value.
                    If My.Computer.FileSystem.DirectoryExists(buff(0)) Then
                        txtPath.Text = buff(0)
                    End If
                End If

            End If
        Finally
            ' Runs even when reading the drop data throws, so the wait cursor never sticks.
            Me.Cursor = TempCursor
        End Try
    End Sub

    Private Sub txtPath_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles txtPath.DragEnter
        ' When file drop is off, the drag effect is left untouched here.
        If _FileDrop Then
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub


    Private Sub txtPath_TextChanged(sender As Object, e As System.EventArgs) Handles txtPath.TextChanged
        Try
            ' Cleared before anything else, so a disabled control or empty text reports no error.
            _IsPathError = False
            With txtPath
                If _Enabled Then
                    txtPath.BackColor = Nothing '背景色を戻す

                    If .Text <> "" Then
                        ' Existence is checked only against the kind chosen by DropType; a folder
                        ' path is an error in file mode and the reverse.
                        If _DropType = tDrop.File Then
                            If Not My.Computer.FileSystem.FileExists(.Text) Then
                                _IsPathError = True
                            End If
                        Else
                            If Not My.Computer.FileSystem.DirectoryExists(.Text) Then
                                _IsPathError = True
                            End If
                        End If
                    Else
                        'contains null or empty string
                    End If

                    If _IsPathError And _ErrorColor <> Nothing Then
                        txtPath.BackColor = _ErrorColor
                    End If
                End If

            End With
        Finally
            ' Raised in Finally so subscribers learn of every text change, including those made by
            ' a drop, a dialog or the Text property, even if the existence check throws.
            RaiseEvent TextChanged(Me, e)
        End Try
    End Sub

    Private Sub btnBrowser_Click(sender As Object, e As System.EventArgs) Handles btnBrowser.Click
        Try
            Dim sPath As String = ""

            ' Picks the dialog's start folder. If the text is an existing C:\work\a.txt, the
            ' dialog opens in C:\work; an existing folder opens in itself. Anything else,
            ' including empty text, leaves sPath "" and falls through to DialogInitDir below.
            If My.Computer.FileSystem.FileExists(txtPath.Text) Then
                sPath = My.Computer.FileSystem.GetParentPath(txtPath.Text)
            Else
                If My.Computer.FileSystem.DirectoryExists(txtPath.Text) Then
                    sPath = txtPath.Text
                End If
            End If

            If Not My.Computer.FileSystem.DirectoryExists(sPath) Then
                sPath = _DialogInitDir
            End If

            If _DropType = tDrop.File Then
                With OpenFileDialog1
                    .InitialDirectory = sPath
                    ' Cleared so the dialog does not prefill a name from an earlier pick.
                    .FileName = ""
                    .Filter = _DialogFilter
                    .Title = _FileDialogTitle
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Assigning the text triggers txtPath_TextChanged, which checks the chosen
                        ' path; a cancelled dialog leaves the text unchanged.
                        txtPath.Text = .FileName
                    End If
                End With
            Else
                With FolderBrowserDialog1
                    .SelectedPath = sPath
                    .Description = _FolderDialogTitle
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Same as the file branch: the new folder goes through the normal
                        ' text-change check.
                        txtPath.Text = .SelectedPath
                    End If
                End With
            End If
           

        Finally
        End Try
    End Sub

    '拡張
    Public Event TextChanged As TextChangedEventHandler  '独自の追加イベント
    Public Event Click As ClickEventHandler  '独自の追加イベント
    Private Sub txtPath_Click(sender As Object, e As System.EventArgs) Handles txtPath.Click
        ' Each wrapper re-raises the inner text box event synchronously with Me as sender and the
        ' original arguments. A key handler that sets e.Handled therefore still affects the text
        ' box.
        RaiseEvent Click(Me, e)
    End Sub
    Public Event GotFocus As GotFocusEventHandler  '独自の追加イベント
    Private Sub txtPath_GotFocus(sender As Object, e As System.EventArgs) Handles txtPath.GotFocus
        RaiseEvent GotFocus(Me, e)
    End Sub

    Public Event LostFocus As LostFocusEventHandler  '独自の追加イベント
    Private Sub txtPath_LostFocus(sender As Object, e As System.EventArgs) Handles txtPath.LostFocus
        RaiseEvent LostFocus(Me, e)
    End Sub
    Public Event KeyDown As KeyDownEventHandler
    Private Sub txtPath_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPath.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub
    Public Event KeyPress As KeyPressEventHandler
    Private Sub txtPath_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtPath.KeyPress
        RaiseEvent KeyPress(Me, e)
    End Sub
    Public Event KeyUp As KeyUpEventHandler
    Private Sub txtPath_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPath.KeyUp
        RaiseEvent KeyUp(Me, e)
    End Sub

    Public Event DoubleClick As DoubleClickEventHandler  '独自の追加イベント
    Private Sub txtPath_DoubleClick(sender As Object, e As System.EventArgs) Handles txtPath.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    
End Class
