''' <summary>
''' Most functions here wrap My.Computer.FileSystem calls in a Try block that swallows exceptions
''' and returns a neutral value instead (an empty string, False or Nothing). Many of them first
''' check existence with FS_FileExists or FS_DirectoryExists, so a missing path gives the same
''' neutral result as a failure. FS_Get_CommandLineArgs passes each argument to FS_FileList.
''' FS_FileList either walks a directory or tests a single file against extension patterns through
''' FS_FileExtension. FS_WriteText and FS_ReadText share Encoding.Default. FS_CheckSaveFile asks the
''' user, through a message box and a save dialog, before an existing file is overwritten.
''' </summary>
Module mdlFileSystem

    '----------------------------------------------------------------------------
    '   機能: コマンドライン引数の取得
    '   引数: sCommandLineArgs                  : コマンドライン引数
    '         sExtention                        : 読み込むファイルタイプの拡張子 (複数指定可)
    '   戻値: 文字列配列                        : ファイルのパス
    '----------------------------------------------------------------------------
    Public Function FS_Get_CommandLineArgs(ByVal sCommandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String), _
                                            ByVal sExtention() As String) As String()

        ' Stays Nothing, not an empty array, when there are no arguments, no file matches or an
        ' exception is caught, so callers must test for Nothing before using the result.
        Dim sResult As String() = Nothing
        Dim sFileName As String = Nothing

        Try
            If sCommandLineArgs.Count > 0 Then
                ' 文字列配列にコマンドライン引数を格納
                Dim sArgs(sCommandLineArgs.Count - 1) As String
                sCommandLineArgs.CopyTo(sArgs, 0)

                ' Each argument may name a file or a folder; a folder adds every matching file in
                ' it and in all its subfolders, because FS_FileList is called with bSubDir True.
                Dim sRtn As New List(Of String)
                For Each sFileName In sArgs
                    ' An argument whose search fails (FS_FileList gives Nothing) adds no file, and the
                    ' other arguments' files are kept.
                    Dim lFiles As List(Of String) = FS_FileList(sFileName, True, sExtention)
                    If lFiles IsNot Nothing Then sRtn.AddRange(lFiles)
                Next

                If sRtn.Count > 0 Then
                    sResult = sRtn.ToArray
                End If
            End If

        Catch oErr As Exception

        End Try

        Return sResult

    End Function

    '----------------------------------------------------------------------------
    '   機能: パスの親パスを取得
    '   引数: sPath                                 : パス
    '   戻値: String                                : 親パス
    '----------------------------------------------------------------------------
    Public Function FS_ParentPath(ByVal sPath As String) As String

        ' An empty string comes back for a path that is neither an existing file nor an existing
        ' directory, so a path that does not exist yet has no parent here.
        Dim sParPath As String = ""
        Dim bExist As Boolean

        Try
            bExist = False
            If FS_FileExists(sPath) = True Then
                bExist = True

            ElseIf FS_DirectoryExists(sPath) = True Then
                bExist = True

            End If

            If bExist = True Then
                ' For "C:\data\a.csv" GetParentPath gives "C:\data", with no trailing backslash.
                sParPath = My.Computer.FileSystem.GetParentPath(sPath)

            End If

        Catch oErr As Exception

        End Try

        Return sParPath

    End Function

    '----------------------------------------------------------------------------
    '   機能: パスのファイル名を取得
    '   引数: sPath                                 : パス
    '         [bExten]                              : 拡張子の有無
    '   戻値: String                                : ファイル名
    '----------------------------------------------------------------------------
    Public Function FS_FileName(ByVal sPath As String, Optional ByVal bExten As Boolean = True) As String

        ' An empty string is returned for a directory, a missing file or a caught exception.
        Dim sFileName As String = ""

        Try
            If FS_FileExists(sPath) = True Then
                ' Extension includes the leading dot, as in ".csv", and is empty when the name has
                ' no extension.
                Dim sFilextn As String = My.Computer.FileSystem.GetFileInfo(sPath).Extension
                sFileName = My.Computer.FileSystem.GetFileInfo(sPath).Name

                If bExten = False Then
                    ' For "report.csv" the name has 10 characters and the extension ".csv" has 4,
                    ' so Substring(0, 6) gives "report"; a name without an extension is kept whole
                    ' because 0 characters are cut.
                    sFileName = sFileName.Substring(0, sFileName.Length - sFilextn.Length)
                End If

            End If

        Catch oErr As Exception

        End Try

        Return sFileName

    End Function

    '----------------------------------------------------------------------------
    '   機能: パスとファイル名を連結する
    '   引数: sPath                                 : パス
    '         sFile                                 : ファイル名
    '   戻値: String                                : 連結パス
    '----------------------------------------------------------------------------
    Public Function FS_CombinePath(ByVal sPath As String, ByVal sFile As String) As String

        Dim sRetPath As String = ""

        Try

            ' Any exception from CombinePath leaves the empty string as the result, so callers
            ' cannot tell a failure from an empty combination.
            sRetPath = My.Computer.FileSystem.CombinePath(sPath, sFile)

        Catch oErr As Exception

        End Try

        Return sRetPath

    End Function

    '----------------------------------------------------------------------------
    '   機能: ファイル一覧の取得
    '   引数: sPath                                 : ファイルが含まれるパス
    '         bSubDir                               : ファイルが含まれるサブフォルダーもすべて処理するしない
    '         sExten                                : (Optional) ファイルの拡張子 (例: ".csv", ".*")
    '   戻値: List(Of String)                       : ファイルのパスの一覧 (失敗時は Nothing)
    '   備考: SearchOption:= SearchOption.SearchTopLevelOnly 又は、SearchOption.SearchAllSubDirectories
    '----------------------------------------------------------------------------
    Public Function FS_FileList(ByVal sPath As String, _
                                ByVal bSubDir As Boolean, _
                                Optional ByVal sExten As String() = Nothing) As List(Of String)

        Dim sRtn As New List(Of String)
        ' sRtn is returned even when it stays empty, so a path that is neither a file nor a
        ' directory yields an empty list; Nothing comes back only when an exception was caught,
        ' for example while walking subfolders.
        Dim sResult As List(Of String) = Nothing

        Try
            Dim iSerOpt As FileIO.SearchOption
            If bSubDir = True Then
                iSerOpt = FileIO.SearchOption.SearchAllSubDirectories
            Else
                iSerOpt = FileIO.SearchOption.SearchTopLevelOnly
            End If

            If FS_DirectoryExists(sPath) = True Then

                ' With no patterns, every file found is listed.
                If sExten Is Nothing Then
                    For Each sFile As Object In My.Computer.FileSystem.GetFiles(sPath, iSerOpt)
                        sRtn.Add(sFile.ToString)
                    Next
                Else
                    ' ".csv" is searched as "*.csv", as the single-file branch below reads it.
                    For Each sFile As Object In My.Computer.FileSystem.GetFiles(sPath, iSerOpt, Array.ConvertAll(sExten, Function(s) If(s.StartsWith("."), "*" & s, s)))
                        sRtn.Add(sFile.ToString)
                    Next
                End If

            ElseIf FS_FileExists(sPath) = True Then

                ' A single file with no patterns is returned as the only entry.
                If sExten Is Nothing Then
                    sRtn.Add(sPath)

                Else
                    Dim sExtn As String
                    For Each sExtn In sExten
                        Dim sTmp As String()
                        ' Splitting on "." gives two parts only for one-dot patterns: "*.csv"
                        ' gives "*" and "csv", and ".csv" gives "" and "csv". A pattern such as
                        ' "a.b.csv" or "csv" has a different count of parts and never matches
                        ' here.
                        sTmp = Split(sExtn, ".")

                        If sTmp.Length = 2 Then
                            ' The comparison ignores case: for "x.CSV" and the pattern ".csv" both
                            ' sides become ".CSV". Each matching pattern adds the path again, so
                            ' the patterns ".csv" and "*.*" list the file twice.
                            If UCase(FS_FileExtension(sPath)) = "." & UCase(sTmp(1)) Then
                                sRtn.Add(sPath)
                            ElseIf UCase(sTmp(1)) = "*" Then
                                sRtn.Add(sPath)
                            End If
                        End If

                    Next
                End If

            End If

            sResult = sRtn

        Catch oErr As Exception

        End Try

        Return sResult

    End Function

    '----------------------------------------------------------------------------
    '   機能: フォルダの作成
    '   引数: sPath                                 : 作成するすべてのディレクトリのパス
    '   戻値: Boolean                               : True= 作成/False= 失敗
    '   備考: 指定された名前のフォルダがすでに存在している場合、例外はスローされない
    '----------------------------------------------------------------------------
    Public Function FS_CreateDirectory(ByVal sPath As String) As Boolean

        ' False is returned both when creation fails and when the directory already exists, so
        ' False alone does not tell the two cases apart.
        Dim bRtn As Boolean = False

        Try
            If FS_DirectoryExists(sPath) = False Then
                My.Computer.FileSystem.CreateDirectory(sPath)
                bRtn = True
            End If

        Catch oErr As Exception

        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: ディレクトリの存在確認
    '   引数: sPath                                 : ディレクトリのパス
    '   戻値: Boolean                               : True= 存在する/False= 存在しない
    '----------------------------------------------------------------------------
    Public Function FS_DirectoryExists(ByVal sPath As String) As Boolean

        ' bRtn starts as False, so a check that throws reads as "does not exist"; FS_FileExists
        ' keeps the same rule.
        Dim bRtn As Boolean

        Try
            bRtn = My.Computer.FileSystem.DirectoryExists(sPath)

        Catch oErr As Exception

        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: ファイルの存在確認
    '   引数: sPath                                 : ファイルのパス
    '   戻値: Boolean                               : True= 存在する/False= 存在しない
    '----------------------------------------------------------------------------
    Public Function FS_FileExists(ByVal sPath As String) As Boolean

        Dim bRtn As Boolean

        Try
            ' A directory path gives False here, which is how FS_FileList and FS_ParentPath tell
            ' files from folders.
            bRtn = My.Computer.FileSystem.FileExists(sPath)

        Catch oErr As Exception

        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: 指定されたファイルが読み取り専用であるか検証
    '   引数: sPath                                 : ファイルのパス
    '   戻値: Boolean                               : True= 読み取り専用/False= 読み取り専用以外
    '----------------------------------------------------------------------------
    Public Function FS_IsReadOnly(ByVal sPath As String) As Boolean

        Dim bRtn As Boolean = False

        Try
            If FS_FileExists(sPath) = True Then
                ' False is also returned for a missing file or for a directory.
                bRtn = My.Computer.FileSystem.GetFileInfo(sPath).IsReadOnly
            End If

        Catch oErr As Exception

        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: ファイルの削除
    '   引数: sPath                                 : ファイルのパス
    '   戻値: Boolean                               : True= 成功/False= 失敗
    '----------------------------------------------------------------------------
    Public Function FS_DeleteFile(ByVal sPath As String) As Boolean

        Dim bRtn As Boolean = False

        Try
            If FS_FileExists(sPath) = True Then
                My.Computer.FileSystem.DeleteFile(sPath)
            End If

            ' Set to True even when no file existed, so True means the file is absent afterwards,
            ' not that something was deleted.
            bRtn = True

        Catch oErr As Exception

        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: パスに最後の円マーク(\)を追加
    '   引数: sPath                                 : パス
    '   戻値: String                                : パス+円マーク
    '----------------------------------------------------------------------------
    Public Function FS_AddBackSlash(ByVal sPath As String) As String

        Dim sRtnPath As String = ""

        Try
            ' An empty path, or Nothing (which compares equal to "" in VB), returns "" rather than
            ' "\". The Substring below also needs at least one character.
            If sPath = "" Then Exit Try

            ' "C:\tmp" becomes "C:\tmp\", while "C:\tmp\" is returned unchanged.
            If sPath.Substring(sPath.Length - 1, 1) = "\" Then
                sRtnPath = sPath
            Else
                sRtnPath = sPath & "\"
            End If

        Catch oErr As Exception

        End Try

        Return sRtnPath

    End Function

    '----------------------------------------------------------------------------
    '   機能: テキストファイルへの書込み
    '   引数: sPath                                 : パス
    '         sText                                 : テキスト
    '         bAppend                               : True:追加書込み, False:上書き書込み
    '         [bCrlf]                               : True:改行コード追加, False:なし(デフォルト)
    '   戻値: Boolean                               : True= 成功/False= 失敗
    '----------------------------------------------------------------------------
    Public Function FS_WriteText(ByVal sPath As String, _
                                 ByVal sText As String, _
                                 ByVal bAppend As Boolean, _
                                 Optional ByVal bCrlf As Boolean = False) As Boolean

        Dim bRtn As Boolean = False

        Dim sTmpText As String = sText

        ' An empty path, or Nothing, returns False before any write is tried.
        If sPath = "" Then Return bRtn

        Try
            If bCrlf = True Then
                ' The line end is added before the normalization below, so it is written as CR LF
                ' as well.
                sTmpText = sTmpText & ControlChars.CrLf
            End If
            ' The files are for Windows tools, so every line ends in CR LF, also where
            ' AppendLine gave LF alone.
            sTmpText = Replace(Replace(sTmpText, ControlChars.CrLf, ControlChars.Lf), ControlChars.Lf, ControlChars.CrLf)

            ' bAppend True adds to the end of an existing file and False replaces its contents; a
            ' missing target folder makes WriteAllText throw, which is returned as False.
            My.Computer.FileSystem.WriteAllText(sPath, sTmpText, bAppend, System.Text.Encoding.Default)
            bRtn = True

        Catch oErr As Exception

        End Try

        Return bRtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: テキストファイルの読込出し
    '   引数: sPath                                 : パス
    '   戻値: String                                : テキスト
    '----------------------------------------------------------------------------
    Public Function FS_ReadText(ByVal sPath As String) As String

        Dim sText As String = ""

        Try
            If FS_FileExists(sPath) = True Then
                ' Reads with the same Encoding.Default that FS_WriteText writes with. A missing,
                ' unreadable or empty file all give the empty string alike.
                sText = My.Computer.FileSystem.ReadAllText(sPath, System.Text.Encoding.Default)
            End If

        Catch oErr As Exception

        End Try

        Return sText

    End Function

    '----------------------------------------------------------------------------
    '   機能: パスのファイル拡張子を取得
    '   引数: sPath                                 : パス
    '   戻値: String                                : ファイル拡張子
    '----------------------------------------------------------------------------
    Public Function FS_FileExtension(ByVal sPath As String, Optional ByVal bDot As Boolean = True) As String

        Dim sExtn As String = ""
        Dim sFilextn As String = ""

        Try
            If FS_FileExists(sPath) = True Then
                sFilextn = My.Computer.FileSystem.GetFileInfo(sPath).Extension

                If bDot = False Then
                    ' bDot False drops only the leading dot, so ".csv" becomes "csv"; a file
                    ' without an extension gives an empty string either way.
                    If sFilextn.Length > 0 Then sFilextn = sFilextn.Substring(1)
                End If

                sExtn = sFilextn
            End If

        Catch oErr As Exception

        End Try

        Return sExtn

    End Function

    '----------------------------------------------------------------------------
    '   機能: ファイルのコピー
    '   引数: sFromPath                             : コピー元ファイルのパス
    '         sToPath                               : コピー先ファイルのパス
    '         bOverWrite                            : 同名ファイルがある場合、上書きするか
    '   戻値: Boolean                               : True= 成功/False= 失敗
    '----------------------------------------------------------------------------
    Public Function FS_CopyFile(ByVal sFromPath As String, _
                                ByVal sToPath As String, _
                                Optional ByVal bOverWrite As Boolean = False) As Boolean

        Dim bRtn As Boolean

        Try
            ' With bOverWrite False, an existing target makes CopyFile throw, which is returned as
            ' False.
            My.Computer.FileSystem.CopyFile(sFromPath, sToPath, bOverWrite)
            bRtn = True

        Catch oErr As Exception

        End Try

        Return bRtn
    End Function

    '----------------------------------------------------------------------------
    '   機能: ファイルが開かれているかをチェックする
    '   引数: sPath                                 : ファイルのパス
    '   戻値: Boolean                               : True= 開いている
    '----------------------------------------------------------------------------
    Public Function FS_IsFileOpen(ByVal sPath As String) As Boolean

        Dim bRtn As Boolean = False
        Try
            ' The whole file is read into memory only to see whether the read succeeds, and the
            ' data is discarded. Any exception, whatever its cause, is reported as True.
            Dim data = My.Computer.FileSystem.ReadAllBytes(sPath)

        Catch oErr As Exception
            bRtn = True
        End Try

        Return bRtn
    End Function

    '----------------------------------------------------------------------------
    '   機能: パスの環境変数を実際の値に変換する
    '   引数: sPath                                 : パス
    '   戻値: String                                : 変換後パス
    '----------------------------------------------------------------------------
    Public Function FS_ENV_TO_PATH(ByVal sPath As String) As String

        Dim sRtnPath As String = sPath
        Dim iSta_pos As Integer = -1
        Dim iEnd_pos As Integer = -1

        ' Only the first %...% pair is expanded; the text before and after it is kept. For
        ' example, "C:\%USER%\x.csv" becomes "C:\" followed by the value of USER and "\x.csv".
        iSta_pos = sPath.IndexOf("%")
        If iSta_pos < 0 Then
            Return sRtnPath
        End If

        ' A single "%", as in "50%", has no second one; IndexOf then gives -1, which is below the
        ' start, so the path is returned unchanged.
        iEnd_pos = sPath.IndexOf("%", iSta_pos + 1)
        If iSta_pos >= iEnd_pos Then
            Return sRtnPath
        End If

        Dim sEnvKey As String
        ' For "C:\%USER%\x.csv" the start is 3 and the end is 8, so Substring(4, 4) gives "USER".
        sEnvKey = sPath.Substring(iSta_pos + 1, (iEnd_pos - iSta_pos) - 1)

        ' The variable is looked up as the system names it (on Windows, whatever its case). One
        ' that is not set leaves the path as given, as cmd does.
        Dim sEnvValue As String = System.Environment.GetEnvironmentVariable(sEnvKey)
        If sEnvValue Is Nothing Then Return sRtnPath
        ' In the same example, Substring(0, 3) keeps "C:\" and Substring(9) keeps "\x.csv" around
        ' the value.
        sRtnPath = sPath.Substring(0, iSta_pos) & sEnvValue & sPath.Substring(iEnd_pos + 1)

        Return sRtnPath

    End Function

    '----------------------------------------------------------------------------
    '   機能: バイナリファイル (= アスキーファイルでない) であるか検証
    '   引数: sPath                                 : パス
    '   戻値: Boolean                               : True= バイナリファイル / False= アスキーファイル
    '----------------------------------------------------------------------------
    Public Function IsBinaryFile(ByVal sPath As String) As Boolean

        ' ファイルの存在をチェック
        If My.Computer.FileSystem.FileExists(sPath) Then
            ' ファイルの内容をすべて読み込む
            Dim b As Byte() = My.Computer.FileSystem.ReadAllBytes(sPath)

            ' データの中にコントロール文字があるか調べる
            Dim bi As Byte
            ' Only bytes 0 through 8 count as control characters. Tab (9), LF (10) and CR (13) do
            ' not, so text with tabs and line breaks is not binary, and neither are bytes of 128
            ' and above. The first such byte ends the scan.
            For Each bi In b
                If bi <= 8 Then
                    Return True
                End If
            Next bi
        End If

        ' A missing file returns False, the same as a text file.
        Return False

    End Function

    '----------------------------------------------------------------------------
    '   機能: ファイル保存時にファイルがすでに存在する場合の上書き確認、置き変え
    '   引数: sPath                                 : ファイルのパス
    '         [sFilter]                             : ファルタ
    '   戻値: String                                : 保存するファイルのパス (キャンセル時は空文字)
    '----------------------------------------------------------------------------
    Public Function FS_CheckSaveFile(ByVal sPath As String, Optional ByVal sFilter As String = "すべてのファイル|*.*") As String

        Dim sRtn As String = ""
        Dim dlgRes As DialogResult

        ' A path with no existing file is returned at once, without asking the user.
        If My.Computer.FileSystem.FileExists(sPath) = False Then
            sRtn = sPath
            Return sRtn
        End If

        dlgRes = MessageBox.Show(sPath & " は既に存在しています。" & ControlChars.CrLf & _
                                "上書きしますか？" _
                                , "ファイルの保存" _
                                , MessageBoxButtons.YesNoCancel _
                                , MessageBoxIcon.Exclamation)

        ' Yes keeps the given path, No opens a save dialog to choose another one, and Cancel or
        ' closing the box returns an empty string.
        If dlgRes = DialogResult.Yes Then
            sRtn = sPath

        ElseIf dlgRes = DialogResult.No Then
            Dim ofd As New SaveFileDialog
            With ofd 'SaveFileDialog のプロパティを設定します。
                ' The dialog opens in the file's folder with its name filled in, so the user can
                ' edit the name or pick another place.
                .InitialDirectory = My.Computer.FileSystem.GetParentPath(sPath)
                .FileName = My.Computer.FileSystem.GetFileInfo(sPath).Name
                'ファイルの種類に表示される選択肢を指定します。
                '[ファイルの種類] で選択されている内容でファイルフィルタがかかります。
                .Filter = sFilter
                .Title = "名前を付けて保存"   'タイトルを設定します。
                If .ShowDialog = DialogResult.OK Then
                    sRtn = ofd.FileName
                Else
                    ' Cancelling the dialog gives an empty string, the same as Cancel in the
                    ' message box, so callers must test for an empty string before saving.
                    sRtn = ""
                End If
            End With
        Else
            sRtn = ""
        End If


        Return sRtn

    End Function

End Module
