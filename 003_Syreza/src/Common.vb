Imports System.IO

''' <summary>
''' Helper functions used by the list control to list files and confirm the save path.
''' </summary>
Module Common

    '-----指定ディレクトリ内のファイル一覧を返す-----
    Public Function FS_FileList(ByVal sPath As String, ByVal bSubDir As Boolean, Optional ByVal sExten() As String = Nothing) As List(Of String)

        Dim arry_Return As New List(Of String) '同じサイズの配列を確保
        ' Stays Nothing until the Try block finishes, so any exception makes the function return
        ' Nothing instead of a partial list.
        Dim arry_Return2 As List(Of String) = Nothing '同じサイズの配列を確保
        Dim so As FileIO.SearchOption
        Dim loop_Item As Object
        Dim loop_Item2 As Object
        Dim loop_Exten As String
        Dim split() As String

        Try

            'サブディレクトリを含める？
            If bSubDir Then
                so = FileIO.SearchOption.SearchAllSubDirectories
            Else
                so = FileIO.SearchOption.SearchTopLevelOnly
            End If

            ' A path that is neither an existing folder nor an existing file yields an empty list.
            If My.Computer.FileSystem.DirectoryExists(sPath) Then 'ディレクトリの場合

                If sExten Is Nothing Then 'フィルタ無し
                    For Each loop_Item In My.Computer.FileSystem.GetFiles(sPath, so)
                        arry_Return.Add(loop_Item.ToString)
                    Next
                Else 'フィルタ有り
                    For Each loop_Item2 In My.Computer.FileSystem.GetFiles(sPath, so, sExten)
                        arry_Return.Add(loop_Item2.ToString)
                    Next
                End If

            ElseIf My.Computer.FileSystem.FileExists(sPath) Then 'ファイルの場合

                If sExten Is Nothing Then 'フィルタ無し
                    arry_Return.Add(sPath)
                Else 'フィルタ有り
                    For Each loop_Exten In sExten
                        split = Strings.Split(loop_Exten, ".")
                        ' Only entries with exactly one dot are used. "*.txt" splits into "*" and
                        ' "txt", while "*.tar.gz" is skipped. The extension comparison ignores
                        ' case.
                        If split.Length = 2 Then '拡張子らしい
                            If UCase(My.Computer.FileSystem.GetFileInfo(sPath).Extension) = UCase("." & split(1)) Then
                                arry_Return.Add(sPath) '拡張子に一致する場合
                            ElseIf UCase(split(1)) = "*" Then
                                arry_Return.Add(sPath) '拡張子に*を含む場合
                            End If
                        End If
                    Next
                End If

            End If

            arry_Return2 = arry_Return

        Catch Ex As Exception
        End Try

        Return arry_Return2

    End Function

    '-----ファイル保存時に同一ファイルがあれば上書き確認を取る-----
    Public Function FS_CheckSaveFile(ByVal sPath As String, Optional ByVal sFilter As String = "すべてのファイル|*.*") As String

        Dim sSavePath As String = ""

        ' Returns the path to save to, or an empty string when the user cancels.
        If Not My.Computer.FileSystem.FileExists(sPath) Then
            '同名ファイルがなかった
            sSavePath = sPath
        Else
            '同名ファイルがあった

            Select Case MessageBox.Show(sPath & " は既に存在しています。" & vbCrLf & "上書きしますか？", "ファイルの保存", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

                Case Windows.Forms.DialogResult.Yes
                    '上書きを選択
                    sSavePath = sPath

                ' The dialog opens in the same folder with the same file name filled in.
                Case Windows.Forms.DialogResult.No
                    'いいえの場合 => ファイル選択画面
                    Dim sfd As New Windows.Forms.SaveFileDialog
                    With sfd
                        .InitialDirectory = My.Computer.FileSystem.GetParentPath(sPath)
                        .FileName = My.Computer.FileSystem.GetFileInfo(sPath).Name
                        .Filter = sFilter
                        .Title = "名前を付けて保存"
                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                            sSavePath = .FileName
                        Else
                            sSavePath = ""
                        End If
                    End With

                Case Else
                    'キャンセル
                    sSavePath = ""
            End Select

        End If

        Return sSavePath

    End Function

End Module
