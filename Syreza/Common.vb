''' --------------------------------------------------------------------------------
''' <summary>
'''     Common																	</summary>
''' --------------------------------------------------------------------------------
Module Common

#Region " FindFileList "
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     パスより指定拡張子のFILELISTを取得	</summary>
    ''' <param name="sPath">	ディレクトリ(or ファイル)		</param>
    ''' <param name="bSubDir">	サブディレクトリを見に行くか	</param>
    ''' <param name="sExten">	拡張子							</param>
    ''' --------------------------------------------------------------------------------
    Public Function FS_FileList(ByVal sPath As String, ByVal bSubDir As Boolean, Optional ByVal sExten() As String = Nothing) As System.Collections.Generic.List(Of String)

        ' The result list is created before any check, so a path that is neither an existing
        ' directory nor an existing file returns an empty list, never Nothing.
        FS_FileList = New System.Collections.Generic.List(Of String)
        Try


            ' Only bSubDir sets the search depth, and it has no effect when sPath names a single
            ' file, because that branch never reads objSrc.
            Dim objSrc As FileIO.SearchOption
            If bSubDir = True Then
                objSrc = FileIO.SearchOption.SearchAllSubDirectories
            Else
                objSrc = FileIO.SearchOption.SearchTopLevelOnly
            End If

            If My.Computer.FileSystem.DirectoryExists(sPath) = True Then
                If sExten Is Nothing Then
                    ' With no patterns given, every file at the chosen depth is listed as a full
                    ' path.
                    For Each sFile In My.Computer.FileSystem.GetFiles(sPath, objSrc) 'ファイル一覧を取得
                        FS_FileList.Add(sFile.ToString)
                    Next
                Else
                    For Each sFile In My.Computer.FileSystem.GetFiles(sPath, objSrc, sExten) 'ファイル一覧を取得
                        FS_FileList.Add(sFile.ToString)
                    Next
                End If
            ElseIf My.Computer.FileSystem.FileExists(sPath) Then
                '指定ファイルが取得出来たら
                If sExten Is Nothing Then
                    FS_FileList.Add(sPath)
                Else
                    '拡張子が指定されていたら

                    For Each sExt In sExten

                        ' Splitting on the dot keeps only patterns with exactly one dot: "*.csv"
                        ' gives {"*", "csv"}, while "csv" (one part) or "*.tar.gz" (three parts)
                        ' is skipped.
                        Dim sSplit() As String = Split(sExt, ".")
                        If sSplit.Length = 2 Then

                            ' Only the part after the dot is compared, upper-cased on both sides,
                            ' so "data.CSV" with pattern "*.csv" compares ".CSV" to ".CSV" and is
                            ' added; the part before the dot is ignored, so "abc.csv" accepts any
                            ' .csv file.
                            If UCase(My.Computer.FileSystem.GetFileInfo(sPath).Extension) = UCase("." & sSplit(1)) Then
                                FS_FileList.Add(sPath)
                                ' Leaving the loop here keeps the path from being added once for
                                ' each matching pattern.
                                Exit For
                            ElseIf UCase(sSplit(1)) = "*" Then
                                FS_FileList.Add(sPath)
                                Exit For
                            End If

                        End If
                    Next

                End If

            End If

        Catch ex As Exception
            ' A search that fails (an unreadable subfolder, an invalid pattern) gives the files
            ' listed before the error, not Nothing.
        End Try

    End Function

#End Region


#Region " ファイル確認 "
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     ファイルの重複を確認する	</summary>
    ''' <param name="sPath">ファイルパス</param>
    ''' --------------------------------------------------------------------------------
    Public Function FS_CheckSaveFile(ByVal sPath As String, Optional ByVal sFilter As String = "すべてのファイル|*.*") As String

        ' An empty result means no path was chosen; every branch that does not settle on a path
        ' leaves or sets it to empty.
        FS_CheckSaveFile = ""

        ' A path that does not exist yet is returned unchanged, with no prompt.
        If My.Computer.FileSystem.FileExists(sPath) = False Then
            FS_CheckSaveFile = sPath
        Else
            ' Yes keeps the same path, No lets the user pick another name, and Cancel gives an
            ' empty string; closing the box from its title bar also returns Cancel for
            ' YesNoCancel.
            Select Case MessageBox.Show(sPath & " は既に存在しています。" & vbCrLf & "上書きしますか？", "ファイルの保存", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

                Case DialogResult.Yes
                    FS_CheckSaveFile = sPath
                Case DialogResult.No
                    Dim sdgOpn As New SaveFileDialog
                    With sdgOpn
                        ' The dialog opens in the existing file's folder with its name filled in,
                        ' and sFilter sets the type list, which defaults to all files.
                        .InitialDirectory = My.Computer.FileSystem.GetParentPath(sPath)
                        .FileName = My.Computer.FileSystem.GetFileInfo(sPath).Name
                        .Filter = sFilter
                        .Title = "名前を付けて保存"
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            FS_CheckSaveFile = .FileName
                        Else
                            FS_CheckSaveFile = ""
                        End If
                    End With
                    ' Disposing after the With block frees the dialog whether OK or cancel was
                    ' chosen.
                    sdgOpn.Dispose()

                Case DialogResult.Cancel
                    FS_CheckSaveFile = ""
            End Select

        End If

    End Function
#End Region

End Module
