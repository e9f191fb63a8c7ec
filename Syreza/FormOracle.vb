Imports System.Security.Cryptography

Partial Class FormOracle

    ''' <summary>
    ''' Saved logons keyed by display name, each value an OracleConnectString; lstHost shows the
    ''' same keys, and every add, overwrite or delete below updates both together.
    ''' </summary>
    Private hConnectString As Hashtable

    ''' <summary>
    ''' Handed to Oracle_Connect on each connect attempt; the form itself never reads it.
    ''' </summary>
    Private _OracleDB As Object

    ''' <summary>
    ''' Cleared at the start of every connect attempt and replaced only when Oracle_Connect
    ''' succeeds, so a caller should read it only when FormResult is OK.
    ''' </summary>
    Private _OraConString As New OracleConnectString
    ''' <summary>
    ''' Set to Cancel on load and to OK only after a successful connect, so closing by Cancel or the
    ''' window's close box reports Cancel.
    ''' </summary>
    Private _FormResult As System.Windows.Forms.DialogResult

    Private _OraclePath As OraclePath


    Public Property OraclePath() As OraclePath
        Get
            OraclePath = Me._OraclePath
        End Get

        Set(ByVal Value As OraclePath)
            Me._OraclePath = Value
        End Set
    End Property

    Public Property OracleDB() As Object
        Get
            OracleDB = Me._OracleDB
        End Get
        Set(ByVal Value As Object)
            Me._OracleDB = Value
        End Set
    End Property

    Public ReadOnly Property OraConString() As OracleConnectString
        Get
            OraConString = Me._OraConString
        End Get
    End Property


    Public ReadOnly Property FormResult() As System.Windows.Forms.DialogResult
        Get
            FormResult = Me._FormResult
        End Get
    End Property


    ''' <summary>
    ''' Runs however the form closes, including Cancel, so added, overwritten and deleted logons are
    ''' written back to the ini file in every case.
    ''' </summary>
    Private Sub FormOracle_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Set_ini_Oracle("Oracle", hConnectString, Me._OraclePath.INI)
    End Sub

    ''' <summary>
    ''' The base form's KeyDown_Enter event starts the same logon as the Connect button and a
    ''' double-click.
    ''' </summary>
    Private Sub FormOracle_KeyDown_Enter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown_Enter
        Try

            Call Call_Oracle_Connect()

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "FormOracle_KeyDown_Enter", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormOracle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim pair As DictionaryEntry

        Dim ide As IDictionaryEnumerator

        Try

            Me.Text = "ログオン"
            ' Stays Cancel unless Call_Oracle_Connect later succeeds.
            Me._FormResult = System.Windows.Forms.DialogResult.Cancel

            If My.Computer.FileSystem.FileExists(Me._OraclePath.INI) Then

                '登録ユーザ情報の取得
                Me.hConnectString = Get_ini_Oracle("Oracle", Me._OraclePath.INI)

                '最終登録ユーザ情報から生成
                ide = Me.hConnectString.GetEnumerator()
                Do While ide.MoveNext
                    pair = ide.Current
                    lstHost.Items.Add(pair.Key)
                Loop
            End If

            ' Covers the case where the ini file does not exist, so the handlers below can use the
            ' table without checking for Nothing.
            If Me.hConnectString Is Nothing Then
                Me.hConnectString = New Hashtable
            End If

            cboHost.Text = ""
            txtUser.Text = ""
            txtPass.Text = ""

            ' Fills the host combo's drop-down from tnsnames aliases. The typed text was cleared
            ' just before, so the combo starts empty.
            Call Set_cboHost_TnsNames(Me._OraclePath.TnsNamesOra)

            ' Set after the items are added, so the saved names already in the list are sorted
            ' too.
            lstHost.Sorted = True

            If Me.lstHost.Items.Count > 0 Then
                ' Selecting the first name raises SelectedIndexChanged, which fills the four input
                ' boxes from that saved logon.
                Me.lstHost.SelectedIndex = 0
            End If

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "FormOracle_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''
    '' 接続先IDを追加する
    ''
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim oraDBConnect As OracleConnectString = Nothing

        Dim sResult As DialogResult = Windows.Forms.DialogResult.OK

        Try

            ' Trimming first means a host or user of only spaces counts as empty in the checks
            ' below.
            Call Trim_InputBox()

            If cboHost.Text = "" Then
                Call MsgBox("ホスト文字列を入力してください。", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If

            If txtUser.Text = "" Then
                Call MsgBox("ユーザIDを入力してください。", MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End If


            ' A blank name is built from the other fields, e.g. user "scott", pass "tiger", host
            ' "orcl" gives "SCOTT / TIGER @ ORCL".
            If Me.txtName.Text = "" Then
                txtName.Text = UCase(Me.txtUser.Text) & " / " & UCase(Me.txtPass.Text) & " @ " & UCase(Me.cboHost.Text)
            End If

            'オラクル機能
            oraDBConnect = New OracleConnectString

            With oraDBConnect

                .Name = Me.txtName.Text
                .User = Me.txtUser.Text
                .Pass = Me.txtPass.Text
                .Host = Me.cboHost.Text

            End With

            ' Hashtable keys are compared case-sensitively, so "Prod" and "PROD" are stored as two
            ' separate logons.
            If Me.hConnectString.ContainsKey(Me.txtName.Text) Then

                sResult = MessageBox.Show("すでに登録済みです。上書きしますか？", Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

                If sResult <> System.Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                ' The name is already in lstHost, so only the stored value is replaced.
                Me.hConnectString(Me.txtName.Text) = oraDBConnect


            Else

                ' Added to the table and the list together, keeping both in step.
                Me.hConnectString.Add(Me.txtName.Text, oraDBConnect)

                Me.lstHost.Items.Add(Me.txtName.Text)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "btnAdd_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''
    '' ダブルクリックした場合に、処理開始(ログオン処理)
    ''
    Private Sub lstHost_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstHost.MouseDoubleClick
        Try
            ' A double-click on empty space leaves no selection, so nothing is attempted.
            If Me.lstHost.SelectedIndex < 0 Then Exit Sub

            Call Call_Oracle_Connect()

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "lstHost_MouseDoubleClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''
    '' リスト選択で表示内容を変更する
    ''
    Private Sub lstHost_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstHost.SelectedIndexChanged
        Try
            Dim oraDBconnect As OracleConnectString

            ' A name with no entry in the table gives Nothing, and the input boxes are then left
            ' unchanged.
            oraDBconnect = CType(Me.hConnectString(IsNothingEx(Me.lstHost.SelectedItem, "")), OracleConnectString)

            If oraDBconnect IsNot Nothing Then
                Me.txtName.Text = oraDBconnect.Name
                Me.txtUser.Text = oraDBconnect.User
                Me.txtPass.Text = oraDBconnect.Pass
                Me.cboHost.Text = oraDBconnect.Host
            End If

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "lstHost_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Try
            ' The selected logon is removed, whatever the name field now says.
            Me.hConnectString.Remove(IsNothingEx(Me.lstHost.SelectedItem, ""))

            ' SelectedItem was read for the table removal before RemoveAt, because after RemoveAt
            ' it no longer refers to this entry.
            Me.txtName.Text = ""
            Me.txtUser.Text = ""
            Me.txtPass.Text = ""
            Me.lstHost.Items.RemoveAt(Me.lstHost.SelectedIndex)


            ' Deselects the tnsnames entry in the host combo.
            Me.cboHost.SelectedIndex = -1

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "btnDel_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Try

            Call Call_Oracle_Connect()

        Catch ex As Exception
            MessageBox.Show(ex.TargetSite.ToString, "btnConnect_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Used both before adding and before connecting, so stored and compared values never carry
    ''' leading or trailing spaces.
    ''' </summary>
    Private Sub Trim_InputBox()

        Me.cboHost.Text = Me.cboHost.Text.Trim
        Me.txtUser.Text = Me.txtUser.Text.Trim
        Me.txtPass.Text = Me.txtPass.Text.Trim
        Me.txtName.Text = Me.txtName.Text.Trim

    End Sub

    Private Sub Set_cboHost_TnsNames(ByVal sTnsNamesOra As String)
        Dim oTnsList As List(Of String)
        Dim sTnsParse As String

        oTnsList = Get_TnsNames(sTnsNamesOra)

        For Each sTnsParse In oTnsList
            Me.cboHost.Items.Add(sTnsParse)
        Next

    End Sub


    ''' <summary>
    ''' Returns the alias names from a tnsnames file in file order, or an empty list when the file
    ''' is missing. Every line that does not start with "#" or a space and contains "=" gives one
    ''' entry.
    ''' </summary>
    Private Function Get_TnsNames(ByVal sPath As String) As List(Of String)

        Dim oTnsList As New List(Of String)
        Dim tnsnames() As String
        Dim oraStr As String

        Dim i As Integer
        Dim j As Integer

        Dim bIsOk As Boolean


        'TNSの解決
        If My.Computer.FileSystem.FileExists(sPath) = False Then Return oTnsList

        ' The file is read with the system's default ANSI code page.
        oraStr = My.Computer.FileSystem.ReadAllText(sPath, System.Text.Encoding.Default)

        ' A file with LF line ends (written on Unix) splits as well as one with CR LF.
        tnsnames = Split(Replace(oraStr, vbCrLf, vbLf), vbLf)

        For i = 0 To UBound(tnsnames)
            bIsOk = True

            ' Tabs become spaces before the leading-space test, so tab-indented continuation lines
            ' are skipped as well.
            tnsnames(i) = Replace(tnsnames(i), vbTab, " ")

            'コメントアウト
            If Mid(tnsnames(i), 1, 1) = "#" Then
                bIsOk = False
            End If
            'スペース
            If Mid(tnsnames(i), 1, 1) = " " Then
                bIsOk = False
            End If

            ' The alias is the text before the first "=", e.g. "ORCL = (DESCRIPTION" gives j = 6
            ' and the name "ORCL".
            j = InStr(tnsnames(i), "=")

            ' Lines without "=", blank lines included, give no name.
            If j <= 0 Then
                bIsOk = False
            End If

            If bIsOk = True Then
                'TNSに登録されている論理名の取得
                oTnsList.Add(tnsnames(i).Substring(0, j - 1).Trim())
            End If
        Next


        Return oTnsList

    End Function

    ''
    '' ログオン情報を ini ファイルに保存する
    ''
    Private Sub Set_ini_Oracle(ByVal sApp As String, ByVal hList As Collections.Hashtable, ByVal sPath As String)
        Dim pair As DictionaryEntry
        Dim i As Integer = 0
        Dim ide As IDictionaryEnumerator
        Dim oraDBInfo As OracleConnectString

        ' With no ini path nothing is written and the file stays as it was.
        If sPath = "" Then Exit Sub

        If hList Is Nothing Then
            Exit Sub
        End If

        'AppNameの削除
        Set_ini_String(sApp, vbNullString, vbNullString, sPath)
        ' Count holds the last index, not the number of entries: three logons store 2 and none
        ' stores -1, which Get_ini_Oracle reads as an empty list.
        Set_ini_Integer(sApp, "Count", hList.Count - 1, sPath)

        ' Hashtable enumeration order is arbitrary, so the numbering in the file need not match
        ' the list's display order.
        ide = hList.GetEnumerator

        Do While ide.MoveNext

            pair = ide.Current

            oraDBInfo = CType(pair.Value, OracleConnectString)

            Set_ini_String(sApp, CStr(i) & ":Key", CStr(pair.Key), sPath)
            ' The password is written as Base64, which never contains "|", so it cannot break the
            ' three-part split in Get_ini_Oracle.
            Set_ini_String(sApp, CStr(i) & ":Val", oraDBInfo.User & "|" & Protect_Pass(oraDBInfo.Pass) & "|" & oraDBInfo.Host, sPath)
            i += 1


        Loop


    End Sub



    Private Function Get_ini_Oracle(ByVal sApp As String, ByVal sPath As String) As Collections.Hashtable
        Dim hDB As New Collections.Hashtable
        Dim i As Integer
        Dim oraConnStr As OracleConnectString
        Dim sVal() As String
        Dim sKey As String

        Dim Ret As Integer
        ' A missing Count or missing file gives -1, and an empty table is returned.
        Ret = Get_ini_Integer(sApp, "Count", -1, sPath)

        Get_ini_Oracle = Nothing

        ' Reads entries 0 through Ret, the inverse of Set_ini_Oracle's numbering.
        If Ret > -1 Then

            For i = 0 To Ret

                sKey = Get_ini_String(sApp, CStr(i) & ":Key", "", sPath)
                sVal = Split(Get_ini_String(sApp, CStr(i) & ":Val", "", sPath), "|")
                ' Forces exactly three parts. "SCOTT|x" leaves Host as Nothing, and anything after
                ' a third "|" is dropped.
                ReDim Preserve sVal(2)

                oraConnStr = New OracleConnectString()

                With oraConnStr
                    .Name = sKey
                    .User = sVal(0)
                    ' A part missing after the ReDim is Nothing, which Convert.FromBase64String
                    ' rejects, so Unprotect_Pass returns it unchanged.
                    .Pass = Unprotect_Pass(sVal(1))
                    .Host = sVal(2)
                End With

                ' Assignment rather than Add, so a key repeated in the file keeps the later entry
                ' instead of throwing.
                hDB(sKey) = oraConnStr


            Next

        End If

        ' Always returns a table, possibly empty, never Nothing.
        Get_ini_Oracle = hDB

    End Function

    ''
    '' The password is kept in the ini file encrypted for the current Windows user (data
    '' protection), as Base64, so that it can be read back only by that user.
    ''
    Private Function Protect_Pass(ByVal sPass As String) As String
        ' Nothing is turned into an empty string first, so an empty password still encrypts to a
        ' non-empty Base64 value.
        Return Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(IsNothingEx(sPass, "")), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''
    '' A value that does not decrypt, as an ini file written before the encryption holds, is the
    '' password itself.
    ''
    Private Function Unprotect_Pass(ByVal sPass As String) As String
        Try
            Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(sPass), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception
            ' For example, plain "tiger" is not valid Base64 (five characters), so
            ' FromBase64String throws and "tiger" itself is returned.
            Return sPass
        End Try
    End Function

    ''' <summary>
    ''' Validates the input, offers to save changed or new logon details, then connects. On success
    ''' it records the logon, sets FormResult to OK and closes the form.
    ''' </summary>
    Private Sub Call_Oracle_Connect()

        Dim oraConString As OracleConnectString

        Dim pair As DictionaryEntry

        'ホスト文字列の先頭と末尾に入力されているスペースをトリムする
        Call Trim_InputBox()

        ' Clearing before validation means an empty host or a failed connect leaves OraConString
        ' cleared.
        Me._OraConString.Clear()

        If Me.cboHost.Text = "" Then
            MessageBox.Show("ホスト文字列が入力されていません", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If


        oraConString = New OracleConnectString

        Dim sResult As DialogResult = Windows.Forms.DialogResult.OK

        With oraConString
            .Name = Me.txtName.Text
            .User = Me.txtUser.Text
            .Pass = Me.txtPass.Text
            .Host = Me.cboHost.Text

        End With

        ' An exact match on all four fields skips both prompts and connects straight away.
        Dim bIsEquals As Boolean = False

        Dim ide As IDictionaryEnumerator = Me.hConnectString.GetEnumerator

        Do While ide.MoveNext

            pair = ide.Current

            Dim eConString As OracleConnectString = CType(pair.Value, OracleConnectString)

            If eConString.User = oraConString.User And _
                eConString.Pass = oraConString.Pass And _
                eConString.Host = oraConString.Host And _
                eConString.Name = oraConString.Name Then
                bIsEquals = True
                Exit Do
            End If
        Loop

        If Not bIsEquals Then

            ' The same name with different details means the user edited a saved logon.
            If Me.hConnectString.ContainsKey(Me.txtName.Text) Then

                sResult = MessageBox.Show("入力されたログイン情報は変更されています。上書きしますか？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                Select Case sResult

                    Case DialogResult.Yes
                        'OK
                        Me.hConnectString(Me.txtName.Text) = oraConString
                    Case DialogResult.Cancel
                        Exit Sub

                    ' No connects with the typed details but leaves the saved logon unchanged.
                    Case DialogResult.No

                End Select
            Else

                sResult = MessageBox.Show("入力されたログイン情報はリストに存在していません。追加してしますか？", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                Select Case sResult

                    Case DialogResult.Yes
                        'OK
                        Me.hConnectString.Add(Me.txtName.Text, oraConString)
                        Me.lstHost.Items.Add(Me.txtName.Text)

                    Case DialogResult.Cancel
                        Exit Sub

                    ' No connects with the typed details without saving them.
                    Case DialogResult.No

                End Select
            End If
        End If

        'Oracleの接続
        If Oracle_Connect(Me._OracleDB, oraConString.User, oraConString.Pass, oraConString.Host) Then
            'アプリケーションの開始
            Me._OraConString = oraConString
            ' Only here does the result become OK. Close then raises FormClosed, which saves the
            ' table.
            Me._FormResult = Windows.Forms.DialogResult.OK
            Call Me.Close()
        End If
    End Sub

End Class
