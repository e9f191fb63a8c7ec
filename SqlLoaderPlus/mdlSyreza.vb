Option Strict Off
Option Explicit On

Imports Syreza

''' <summary>
''' Runs the trial-period check and key registration at start-up, keeping shared state in the
''' module-level INFO and PATH structures. Get_Syreza_Init fills PATH, reads any saved User and Pass
''' from the registry into INFO, validates them with Check_UserPass, and copies INFO into the
''' FormVersion dialog. When the user is unregistered, it uses the code from Check_Limit to decide
''' whether to warn, show the dialog or refuse start-up. Show_FormVersion reads what the user typed
''' back into INFO, checks it again and saves it through Set_GrobalInfo. Trial values in the
''' registry pass through the String_CtoA/String_AtoC digit encoding, and Get_Syreza_Init must run
''' first because it creates the frmVersion that the other routines use.
''' </summary>
Module mdlSyreza

    'シェアウェア試用期間（月単位）
    Public Const C_AddMonth As Integer = 1

    ''' <summary>
    ''' Holds the registration state: User and Pass as entered or stored, Soft as the product text
    ''' mixed into the regular key check, Limit as the trial end date text shown in the dialog, and
    ''' Regist, which only Check_UserPass sets.
    ''' </summary>
    Public Structure typeInfo
        Dim User As String
        Dim Pass As String
        Dim Limit As String
        Dim Soft As String
        Dim Regist As Boolean
    End Structure

    ''' <summary>
    ''' Full paths in the program's startup folder, filled by Get_GrobalFilePath; Err stays empty
    ''' until then, and Err_Exception handles that case.
    ''' </summary>
    Public Structure TypePath
        Dim Exe As String
        Dim ini As String
        Dim xml As String
        Dim Temp As String
        Dim Err As String
        Dim Log As String
        Dim Debug As String
    End Structure

    Public Enum SoftwareType
        Free = 0
        Kanpa
        Share
    End Enum

    ''' <summary>
    ''' C_PassNo sits between product name and user name in the regular key check; C_KanpaUser is
    ''' the prefix of the alternative check, and a Pass of that form also moves storage to the root
    ''' key in Set_GrobalInfo.
    ''' </summary>
    Public Const C_PassNo As String = "0"
    Public Const C_KanpaUser As String = "Syreza1"

    ''' <summary>
    ''' U, P and S are read from C_RegistryRoot first and from C_RegistryKey second, while the trial
    ''' values V, D, N and DL live only under C_RegistryKey and are stored encoded by String_CtoA.
    ''' </summary>
    Private Const C_RegistryRoot As String = "HKEY_CURRENT_USER\Software\Microsoft\MSworks"
    Private Const C_RegistryKey As String = "HKEY_CURRENT_USER\Software\Microsoft\MSworks\SLP"
    Private Const C_V_Version As String = "V"
    Private Const C_V_Date As String = "D"
    Private Const C_V_Name As String = "N"
    Private Const C_V_Date_LAST As String = "DL"
    Private Const C_R_USER As String = "U"
    Private Const C_R_PASS As String = "P"
    Private Const C_R_SOFT As String = "S"

    'バージョン情報フォームのホルダー
    Private frmVersion As FormVersion

    ''' <summary>
    ''' Shared by every routine here; INFO is reloaded at init and updated again after the dialog
    ''' closes.
    ''' </summary>
    Public INFO As typeInfo
    Public PATH As TypePath

    '==============================================
    '　Syrezaの初期処理
    '==============================================
    Public Function Get_Syreza_Init(ByVal frmMain As Form) As Boolean
        ' Stays False only when the trial check failed and the user still did not register in the
        ' dialog.
        Dim bRet As Boolean = False

        frmMain.Text = "SqlLoader支援"

        '特別なフォームのインスタンスを取得
        '------------------------------
        frmVersion = New FormVersion
        frmVersion.ShowInTaskbar = True
        frmVersion.ShowIcon = True

        '前処理
        '-----------------------
        Call Get_GrobalFilePath()   'プログラムのパスを取得
        ' Stored keys are loaded after the paths and validated before Set_VersionInfo, so
        ' INFO.Regist is already set when it is copied to the dialog.
        Call Get_GrobalInfo()       '情報を取得
        Call Check_UserPass()       '解鍵情報を認証

        '情報画面にシェアウェア情報を渡す
        '-----------------------
        Call Set_VersionInfo(frmMain)

        '基本設定
        '----------------------------
        Select Case SoftwareType.Share

            ' The selector is the constant SoftwareType.Share, so only the Share branch runs.
            Case SoftwareType.Free
                'Free版は無条件でフリー

            Case SoftwareType.Kanpa
                'カンパ版起動なら登録フォーム表示（画面の表示のみ）
                If INFO.Regist = False Then Show_FormVersion(True)

            Case SoftwareType.Share
                'レジストリに登録されていなければ
                If INFO.Regist = False Then
                    '使用時間をチェック
                    Dim sDate As String = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Version, ""))
                    ' Check_Limit returns 0 within the trial, 1 when expired, 2 when the last
                    ' start lies after today and 3 when trial data is missing or unreadable; it
                    ' also sets INFO.Limit.
                    Dim nChk As Integer = Check_Limit()
                    If nChk = 0 Then
                        ' Refreshes the dialog so it shows the Limit just computed by Check_Limit.
                        Call Set_VersionInfo()

                        ' During a valid trial the dialog opens on its own only when no ini file
                        ' exists or the stored version is not 1.0.0, and an empty V on first start
                        ' counts as different.
                        Dim bLimit As Boolean = False

                        'iniファイルが存在しない場合（初回起動時）
                        If My.Computer.FileSystem.FileExists(PATH.ini) = False Then bLimit = True

                        '前回の起動より新しいVerが起動したとき
                        If sDate <> "1.0.0" Then bLimit = True

                        If bLimit = True Then
                            Call Show_FormVersion(True)
                        End If
                    Else
                        Select Case nChk

                            ' DL is set to today, so on a later start the last-start date is not
                            ' after today and code 2 cannot result from this write.
                            Case 1
                                'シェアウェアの試用期間が過ぎた場合
                                My.Computer.Registry.SetValue(C_RegistryKey, C_V_Date_LAST, String_CtoA(Now.ToShortDateString))
                                MessageBox.Show("シェアウェアの試用期限が過ぎました。", "SqlLoader支援", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            Case 2
                                'シェアウェアの最終起動日が未来日になっていた場合（時計推移に対する警告）
                                MessageBox.Show("最終起動日が未来日付に設定されています。", "SqlLoader支援", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ' Placeholder text replaces any date Check_Limit put into Limit,
                                ' so the dialog shows no end date.
                                INFO.Limit = "----/--/--"

                            Case 3
                                'バージョン情報や試用開始日の情報がおかしい場合
                                MessageBox.Show("ソフトウェア情報に相違が発見されました。", "SqlLoader支援", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                INFO.Limit = "----/--/--"

                            Case Else
                                MessageBox.Show("シェアウェアの試用期限が過ぎました。[Code=" & nChk.ToString & "]", "SqlLoader支援", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End Select

                        '一旦無効にする
                        Call Set_VersionInfo()

                        '登録フォーム表示（画面の表示のみ）
                        Call Show_FormVersion(True)
                        ' The dialog may have registered the user through Show_FormVersion; only
                        ' if it did not does start-up fail here, and then the registry writes
                        ' below are skipped.
                        If INFO.Regist = False Then
                            Return bRet
                        End If
                    End If
                End If

        End Select

        'レジストリに登録（おまじない）
        My.Computer.Registry.SetValue(C_RegistryKey, C_V_Version, String_CtoA("1.0.0"))
        ' V and DL are written on every successful start; DL is what Check_Limit compares with
        ' today for code 2, and V feeds the version comparison on the next start.
        My.Computer.Registry.SetValue(C_RegistryKey, C_V_Date_LAST, String_CtoA(Now.ToShortDateString))

        'フォームを非表示にする
        frmVersion.ShowInTaskbar = False
        ' Taskbar and icon display were turned on only for the start-up dialog.
        frmVersion.ShowIcon = False

        bRet = True

        Return bRet
    End Function


    '==============================================
    '　フォームを表示する
    '==============================================
    Sub Show_FormVersion(Optional ByVal bCenterScreen As Boolean = False)
        ' Captured before the dialog, so for a user already registered nothing is copied back from
        ' the dialog or saved.
        Dim bRegistSkip As Boolean = INFO.Regist

        With frmVersion
            Dim nPos As FormStartPosition = .StartPosition
            If bCenterScreen = True Then .StartPosition = FormStartPosition.CenterScreen
            ' Modal; execution resumes only after the user closes the dialog.
            .ShowDialog()

            If bRegistSkip = False Then
                '解鍵情報取得
                INFO.User = .User
                INFO.Pass = .Pass
                ' An empty RegistSoft falls back to the product name, so Check_UserPass still has
                ' the text the regular key check compares against.
                If .RegistSoft = "" Then
                    INFO.Soft = "SqlLoaderPlus"
                Else
                    INFO.Soft = .RegistSoft
                End If
                ' Both empty means nothing was entered; nothing is checked, and Set_GrobalInfo
                ' also returns early.
                If INFO.User = "" And INFO.Pass = "" Then
                    '入力されなければ、認証しない
                Else
                    '起動し直さなくても認証処理を行う
                    Call Check_UserPass()
                    If INFO.Regist = True Then
                        '登録成功なら新しいバージョン情報
                        Call Set_VersionInfo(Nothing)
                    Else
                        'レジストが不正な場合は、情報を消す
                        INFO.User = ""
                        INFO.Pass = ""
                        MessageBox.Show("レジストキーが不正です。", "SqlLoader支援", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

                .StartPosition = nPos
                Call Set_GrobalInfo()
            End If
        End With
    End Sub

    '==================================================================
    '　例外処理の発生時に、プログラムのパスにエラー情報を出力する
    '==================================================================
    Public Sub Err_Exception(ByVal ex As Exception)
        ' Each call appends the date, message and stack trace to the error file in the system
        ' default encoding, then shows the message.
        Dim sWork As New System.Text.StringBuilder
        Dim sPath As String = PATH.Err

        '初回起動時はここでセットする
        '-----------------------------------
        If sPath = "" Then
            ' Fallback for an exception raised before Get_GrobalFilePath has set PATH.Err; it uses
            ' the same file name set there.
            sPath = My.Computer.FileSystem.CombinePath(Application.StartupPath, "SqlLoaderPlus_Error.txt")
        End If

        sWork.AppendLine(Now.ToShortDateString)
        sWork.AppendLine("   " & ex.Message)
        sWork.AppendLine(ex.StackTrace)

        My.Computer.FileSystem.WriteAllText(sPath, sWork.ToString, True, System.Text.Encoding.Default)

        Show_Message(ex.Message, "例外エラー", MessageBoxIcon.Error)
    End Sub

    '==================================================================
    '　メッセージを表示する(BackgroundWorkerから呼ばれた時は、フォームのスレッドで表示する)
    '==================================================================
    Public Sub Show_Message(ByVal sText As String, ByVal sCaption As String, ByVal nIcon As MessageBoxIcon)
        ' The first open form serves as the UI-thread anchor; with no open form the box is shown
        ' on the calling thread.
        Dim oForm As Form = If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
        If oForm IsNot Nothing AndAlso oForm.InvokeRequired Then
            oForm.Invoke(Sub() MessageBox.Show(sText, sCaption, MessageBoxButtons.OK, nIcon))
        Else
            MessageBox.Show(sText, sCaption, MessageBoxButtons.OK, nIcon)
        End If
    End Sub

    '==============================================
    '　デバッグログを出力する
    '==============================================
    Public Sub Output_Debug_Log(ByVal sMessage As String)
    End Sub

#Region "Private"

    '==============================================
    '　バージョン情報を出力
    '==============================================
    Private Sub Set_VersionInfo(Optional ByVal frmMain As Form = Nothing)
        With frmVersion
            ' Calls without a form leave the icon set at start-up unchanged.
            If frmMain Is Nothing = False Then
                .Icon = frmMain.Icon
            End If
            ' Copies the current state into the dialog; INFO changes reach the dialog only through
            ' another call, as Get_Syreza_Init makes after Check_Limit.
            .Regist = INFO.Regist
            .User = INFO.User
            .Pass = INFO.Pass
            .RegistSoft = INFO.Soft
            .Limit = INFO.Limit
            .Title = "SqlLoader支援"
            .Version = "1.0.0"
            .SoftType = SoftwareType.Share
        End With
    End Sub

    '==============================================
    '　システムのパス一覧を取得する
    '==============================================
    Private Sub Get_GrobalFilePath()
        ' An exception here leaves the remaining PATH fields unset, because the catch does
        ' nothing.
        Dim sPath As String = Application.StartupPath

        Try
            PATH.Err = My.Computer.FileSystem.CombinePath(sPath, "SqlLoaderPlus_Error.txt")
            ' The log name carries the start date in yyyyMMdd form, giving one log file per day.
            PATH.Log = My.Computer.FileSystem.CombinePath(sPath, "SqlLoaderPlus_" & Format(Now, "yyyyMMdd") & ".log")
            PATH.ini = My.Computer.FileSystem.CombinePath(sPath, "SqlLoaderPlus.ini")
            PATH.xml = My.Computer.FileSystem.CombinePath(sPath, "SqlLoaderPlusXml.xml")
            PATH.Temp = My.Computer.FileSystem.CombinePath(sPath, "SqlLoaderPlus.tmp")
            PATH.Debug = My.Computer.FileSystem.CombinePath(sPath, "SqlLoaderPlus_Debug.txt")
            PATH.Exe = Application.ExecutablePath
        Catch ex As Exception

        End Try
    End Sub

    '==============================================
    '　その他の情報一覧を取得する
    '==============================================
    Private Sub Get_GrobalInfo()
        '独自方式
        INFO.User = IsNothingEx2((My.Computer.Registry.GetValue(C_RegistryRoot, C_R_USER, "")), "")
        INFO.Pass = IsNothingEx2((My.Computer.Registry.GetValue(C_RegistryRoot, C_R_PASS, "")), "")
        INFO.Soft = IsNothingEx2((My.Computer.Registry.GetValue(C_RegistryRoot, C_R_SOFT, "")), "")

        '独自方式で取れなければWindows規定方式
        If INFO.User = "" And INFO.Pass = "" Then
            ' Fallback to the C_RegistryKey subkey when neither value exists under the root;
            ' afterwards Soft is forced to the product name whatever was stored, and Limit is left
            ' for Check_Limit.
            INFO.User = IsNothingEx2((My.Computer.Registry.GetValue(C_RegistryKey, C_R_USER, "")), "")
            INFO.Pass = IsNothingEx2((My.Computer.Registry.GetValue(C_RegistryKey, C_R_PASS, "")), "")
            INFO.Soft = IsNothingEx2((My.Computer.Registry.GetValue(C_RegistryKey, C_R_SOFT, "")), "")
        End If

        'ソフトウェア種別を設定
        INFO.Soft = "SqlLoaderPlus"

        '有効期間は検索中に算出
        INFO.Limit = ""
    End Sub

    '==============================================
    '　解鍵情報をレジストリに保存する
    '==============================================
    Private Sub Set_GrobalInfo()
        '解鍵情報がないなら処理を抜ける
        If INFO.User = "" And INFO.Pass = "" Then Exit Sub

        ' The key goes to the root key when Pass has the C_KanpaUser form and to the subkey
        ' otherwise; Get_GrobalInfo reads it back in that order.
        Dim sPath As String = ""

        '認証用パスコードが一致していたらシステム変更
        If String_CtoA(C_KanpaUser & INFO.User) = INFO.Pass Then
            sPath = C_RegistryRoot
        Else
            sPath = C_RegistryKey
        End If

        '情報を書込み
        My.Computer.Registry.SetValue(sPath, C_R_USER, INFO.User)
        My.Computer.Registry.SetValue(sPath, C_R_PASS, INFO.Pass)
        My.Computer.Registry.SetValue(sPath, C_R_SOFT, INFO.Soft)
    End Sub

    '=============================================
    '　シェアウェアの使用制限期間をチェック
    '=============================================
    Private Function Check_Limit() As Integer
        ' bChk gathers every format failure, so code 3 takes precedence over the date checks.
        Dim bChk As Boolean = True
        Dim nRet As Integer = -1

        '試用開始日、最終起動日、製品名、バージョン
        '----------------------------------------
        Dim dt1 As Date
        Dim dt2 As Date
        Dim dtLast As String
        ' Each trial value goes through String_AtoC, and a missing or malformed value decodes to
        ' an empty string.
        Dim sSoftName As String = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Name, ""))
        Dim sVersion As String = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Version, ""))
        Dim sStart As String = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Date, ""))
        dtLast = String_AtoC(My.Computer.Registry.GetValue(C_RegistryKey, C_V_Date_LAST, ""))

        ' No name and no start date means a first start: the trial begins today and the key fields
        ' in INFO are cleared, while V and DL are written later by Get_Syreza_Init.
        If sSoftName = "" And sStart = "" Then
            '存在しない場合、設定する
            sSoftName = "SqlLoaderPlus"
            sVersion = "1.0.0"
            sStart = Now.ToShortDateString
            dtLast = Now.ToShortDateString
            My.Computer.Registry.SetValue(C_RegistryKey, C_V_Name, String_CtoA("SqlLoaderPlus"))
            My.Computer.Registry.SetValue(C_RegistryKey, C_V_Date, String_CtoA(sStart))

            INFO.User = ""
            INFO.Pass = ""
        End If

        '製品内容をチェック
        If sSoftName <> "SqlLoaderPlus" Then bChk = False
        ' The version must be numeric once the dots are removed, so 1.0.0 becomes 100 and passes,
        ' and an empty value fails.
        If IsNumeric(Replace(sVersion, ".", "")) = False Then bChk = False

        '日付をチェック
        If IsDate(sStart) = True Then
            ' The trial ends C_AddMonth month after the start, so a start in March gives a limit
            ' in April, with Date.AddMonths moving to the last day of the month when that day does
            ' not exist.
            dt1 = CDate(sStart).AddMonths(C_AddMonth)
            INFO.Limit = dt1.ToShortDateString
        Else
            bChk = False
        End If

        If IsDate(dtLast) = True Then
            'フォーマットされた過去データの文字列をDateに変換
            dt2 = CDate(dtLast)
        Else
            bChk = False
        End If


        ' The checks run in order: format failure gives 3, a last start after today gives 2, and a
        ' limit before today gives 1; the limit day itself still counts as within the trial.
        If bChk = False Then
            nRet = 3
        ElseIf (dt2 > Now.Date) Then
            nRet = 2
        ElseIf (dt1 < Now.Date) Then
            nRet = 1
        Else
            nRet = 0
        End If

        Check_Limit = nRet
    End Function

    '=============================================
    '　UserとPassから認証（解鍵）する
    '=============================================
    Private Sub Check_UserPass()
        ' Works on copies, so the INFO strings keep any line breaks and only INFO.Regist changes.
        Dim sUser As String = INFO.User, sPass As String = INFO.Pass, sSoft As String = INFO.Soft
        Dim sNo As String = C_PassNo

        INFO.Regist = False
        If sUser Is Nothing Then Exit Sub
        If sPass Is Nothing Then Exit Sub
        ' A user name without a dot is rejected before any comparison.
        If sUser.IndexOf(".") < 0 Then Exit Sub

        ' ".exe" is removed from anywhere in Soft, ignoring case, and CRLF pairs are removed from
        ' User and Pass.
        sSoft = IsNothingEx2((Replace(sSoft, ".exe", "", 1, -1, CompareMethod.Text)), "")
        sUser = IsNothingEx2((Replace(sUser, vbCrLf, "")), "")
        sPass = IsNothingEx2((Replace(sPass, vbCrLf, "")), "")

        ' Regular form: Pass must equal the encoding of Soft, C_PassNo and User joined in that
        ' order.
        If String_CtoA(sSoft & sNo & sUser) = sPass Then
            INFO.Regist = True
        End If

        'カンパ版の処理
        If String_CtoA(C_KanpaUser & sUser) = sPass Then
            INFO.Regist = True
        End If

    End Sub

    '==============================================
    '　暗号文を復号化する
    '==============================================
    Private Function String_AtoC(ByVal Expression As Object) As String
        ' Reverses String_CtoA: each group starts with one digit giving the length of the decimal
        ' character code that follows, so "265266" reads 2 and takes "65" to give A, then reads 2
        ' and takes "66" to give B, yielding "AB".
        Dim iLoop As Integer
        Dim iLen As Integer
        Dim iSpliter As Integer
        Dim sTextASCII As String = ""
        Dim sTextAscii2 As String = ""
        Dim sTextASCII3 As String = ""
        Dim sTextASCII4 As String = ""

        If Expression Is Nothing Then Return sTextASCII4

        Try
            Dim sText As String = Expression.ToString

            iSpliter = 1
            Do Until Len(sText) = 0
                ' A non-digit where a length belongs makes CInt throw, and the catch then returns
                ' an empty string instead of a partial result.
                iLen = CInt(Mid(sText, 1, 1))
                sText = Mid(sText, 2)

                'ひとまとまり
                For iLoop = iSpliter To iLen
                    sTextASCII = Mid(sText, iLoop, 1)
                    sTextAscii2 = sTextAscii2 & sTextASCII
                Next

                ' The collected number becomes a character only when the group's last character is
                ' a digit.
                If IsNumeric(sTextASCII) = True Then
                    sTextASCII3 = sTextASCII3 & Chr(CInt(sTextAscii2))
                    sTextAscii2 = ""
                End If

                sText = Mid(sText, iLen + 1)
            Loop

            sTextASCII4 = sTextASCII3

        Catch ex As Exception
            Err.Clear()
        End Try

        Return sTextASCII4
    End Function

    '==============================================
    '　文字列情報を暗号化する
    '==============================================
    Private Function String_CtoA(ByVal Expression As String) As String
        ' Writes each character as its Asc code in decimal, preceded by the number of digits in
        ' that code, so "A1" gives 2 and 65, then 2 and 49, yielding "265249".
        Dim iLoop As Integer
        Dim iLen As Integer
        Dim iTextLen As Integer
        Dim sTextASCII As String = ""
        Dim sTextAscii2 As String = ""
        Dim sText As String
        Dim sTextCRYPT As String = ""

        Try
            sText = Expression
            iTextLen = Len(sText)
            ' Empty or Nothing input gives an empty result.
            If iTextLen = 0 Then Exit Try
            sTextCRYPT = ""

            For iLoop = 1 To iTextLen
                sTextASCII = Asc(Mid(sText, iLoop, 1)).ToString
                iLen = Len(sTextASCII)
                sTextAscii2 = sTextAscii2 & iLen & sTextASCII
            Next

            sTextCRYPT = sTextAscii2
        Catch ex As Exception
            Err.Clear()
        End Try

        String_CtoA = sTextCRYPT
    End Function

    '==============================================
    '　オブジェクト Null チェック
    '==============================================
    Private Function IsNothingEx2(ByVal Expression As Object, ByVal sDefault As String) As String
        ' Both Nothing and an object whose text is empty return sDefault.
        Dim sText As String = sDefault

        If Expression Is Nothing Then
        Else
            If Expression.ToString = "" Then
            Else
                sText = Expression.ToString
            End If
        End If

        IsNothingEx2 = sText
    End Function

#End Region

End Module
