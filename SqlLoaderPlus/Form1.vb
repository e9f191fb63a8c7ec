' Lists the connected Oracle user's tables and, for the ones selected, writes SQL*Loader input
' into a save folder: a control file and a data file per table, a loader batch, and a SQL*Plus
' batch and script that can rebuild the data files. It can also read a control file and its data
' file back into a viewer. btnMake_Click checks the input, copies the control values into tBgw,
' starts bgwMake and then blocks on frmDialog. DoWork handles one table at a time: Get_Table fills
' the shared typTable array, which Make_File_CTL and Make_SQL_DAT/Make_File_DAT then read. The
' loader batch is built in three passes that must run in order: header, one line per table, then
' the end label.
Imports Syreza
Imports Syreza.mdlControl
Imports Syreza.mdlSystem
Imports Syreza.mdlOracle
Imports System.ComponentModel
Imports System.Text

''' <summary>
''' SQL*Loader支援アプリケーション - フォーム
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Echoed into the banner of both generated batch files, below the generator line.
    ''' </summary>
    Private Const C_COMMENT_URL As String = "http://sqlloader-tools.example/"
    ''' <summary>
    ''' Remembers the last control file that was opened, so the next file dialog starts in its
    ''' folder with its name filled in. A cancelled dialog sets it back to empty.
    ''' </summary>
    Private sCtlPath As String = ""

    ''' <summary>フォームロード処理</summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' When Get_Syreza_Init returns False, the form is disposed and End stops the process,
            ' so none of the setup below runs.
            If Get_Syreza_Init(Me) = False Then
                Me.Dispose()
                End
            End If

            '-- リストビュー初期化
            With lvwTable
                .FileDrop = False
                ' The column order matters: btnMake_Click reads SubItems(0) as the table name and
                ' SubItems(1) as the comment. The default widths "90|121" in Load_ini_Setting give
                ' one width for each of these two columns.
                .Columns.Add("テーブル名")
                .Columns.Add("コメント")
            End With

            ' The four output-folder boxes take a folder as their drop type. txtDat_TextChanged
            ' copies txtDat into the other three.
            txtDat.DropType = Syreza.TextBoxBrowser.tDrop.Folder
            txtDsc.DropType = Syreza.TextBoxBrowser.tDrop.Folder
            txtLog.DropType = Syreza.TextBoxBrowser.tDrop.Folder
            txtBad.DropType = Syreza.TextBoxBrowser.tDrop.Folder

            Me.NotifyIcon = FormEx.TaskIconType.Alert
            Me.NotifyIconMenu = cmsTaskTray

            ' Sets the defaults and then overrides them from the ini file. It must run before the
            ' lines below, which reset the connection-dependent state no matter what was loaded.
            Load_ini_Setting()

            ' The target and the table list start empty, and the three areas stay disabled until
            ' OracleConnect_Connect fills the list and enables them.
            txtTarget.Text = ""
            ' The count label uses the same "<n>個" format as in OracleConnect_DisConnect and
            ' lvwTable_SelectedIndexChanged.
            lblCount.Text = lvwTable.SelectedItems.Count.ToString & "個"
            lvwTable.Items.Clear()
            grpTable.Enabled = False
            grpOption.Enabled = False
            pnlMake.Enabled = False
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ホスト一覧画面を表示する
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Runs once the form is visible. The Connect and DisConnect events from OracleConnect
            ' are handled further down and switch the table and option areas on or off.
            OracleConnect.Show_HostList()

        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' フォームクローズ時処理
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The option controls and the list column widths are saved to the ini file.
            ' Load_ini_Setting reads them back at the next start.
            Set_Application_Setting(grpOption, PATH.ini)
            Set_ini_ListView_Width(lvwTable, PATH.ini)
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub


#Region " 作成対象テーブル選択 "

    ''' <summary>すべてのテーブル名を選択するボタン</summary>
    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        Try
            ' Changing the selection raises SelectedIndexChanged, which refreshes the count label.
            lvwTable.SelectAllItem()
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>すべてのテーブル名を選択解除するボタン</summary>
    Private Sub btnCanAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCanAll.Click
        Try
            lvwTable.SelectAllItem(False)
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>テーブル一覧の選択を反転するボタン</summary>
    Private Sub btnReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReverse.Click
        Try
            Dim bCheck As Boolean
            With lvwTable
                ' BeginUpdate/EndUpdate suppress redrawing while every item's Selected flag is
                ' flipped. For example, with 3 of 5 items selected, the other 2 end up selected.
                .BeginUpdate()
                For i As Integer = 0 To .Items.Count - 1
                    If .Items(i).Selected Then
                        bCheck = False
                    Else
                        bCheck = True
                    End If
                    .Items(i).Selected = bCheck
                Next
                .EndUpdate()
            End With

        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>制御ファイル設定の有効/無効</summary>
    Private Sub chkCtl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCtl.CheckedChanged
        Try
            ' The same rule is applied at startup in Load_ini_Setting, so the panel always follows
            ' the checkbox.
            pnlCtl.Enabled = chkCtl.Checked
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>実行バッチ保存先の有効/無効</summary>
    Private Sub chkBat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBat.CheckedChanged
        Try
            pnlBat.Enabled = chkBat.Checked
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>バージョン情報メニュー</summary>
    Private Sub mnuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersion.Click
        Try
            Show_FormVersion(False)
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>オプションメニュー</summary>
    Private Sub mnuOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOption.Click
        Try
            OracleConnect.Show_FormOraclePath()
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>通知アイコン - ウィンドウ最大化メニュー</summary>
    Private Sub cmsTaskTrayWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsTaskTrayWindow.Click
        Try
            ' Restores the window to Normal from either the minimized or the maximized state.
            Me.WindowState = FormWindowState.Normal
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>通知アイコン - 終了</summary>
    Private Sub cmsEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsEnd.Click
        ' Close raises FormClosing, so choosing exit from the tray menu also saves the settings.
        Try : Me.Close() : Catch ex As Exception : Err_Exception(ex) : End Try
    End Sub

#End Region

#Region " 作成実行 "

    ''' <summary>作成ボタン</summary>
    Private Sub btnMake_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMake.Click
        Try
            '-- 入力チェック
            If lvwTable.SelectedItems.Count <= 0 Then
                MsgBox("対象が選択されていません", MsgBoxStyle.Exclamation, C_Title)
                Exit Sub
            End If

            ' Counts only the control, data and batch checkboxes. chkDatMaker is not counted, so
            ' if it is the only box checked, the message below is shown.
            Dim iSelItem As Integer = 0
            If chkCtl.Checked Then iSelItem += 1
            If chkDat.Checked Then iSelItem += 1
            If chkBat.Checked Then iSelItem += 1
            If iSelItem = 0 Then
                MsgBox("制御ファイル・データファイル・実行バッチファイル" & vbNewLine & _
                       "いずれかにチェックを入れてください。", _
                       MsgBoxStyle.Exclamation, C_Title)
                Exit Sub
            End If

            ' Check_Folder accepts an empty path, but every file goes into the save folder.
            If txtDat.Text = "" Then
                MsgBox("Datファイルの出力先を設定しなおしてください。", MsgBoxStyle.Exclamation, C_Title)
                Exit Sub
            End If
            ' Check_Folder can offer to create a missing folder. It returns False when the user
            ' declines or the folder cannot be created.
            If Check_Folder(txtDat.Text, "Dat") = False Then Exit Sub
            ' The log, bad and discard folders are only used by the loader batch. Make_File_Loader
            ' leaves out the option for any folder that is empty.
            If chkBat.Checked Then
                If Check_Folder(txtLog.Text, "Log") = False Then Exit Sub
                If Check_Folder(txtBad.Text, "Bad") = False Then Exit Sub
                If Check_Folder(txtDsc.Text, "Dsc") = False Then Exit Sub
            End If

            ' The wait cursor is reset in the Finally block of bgwMake_RunWorkerCompleted.
            Me.Cursor = Cursors.WaitCursor

            '-- BackGroundWorker に渡す情報設定
            tBgw.txtBad = txtBad.Text
            tBgw.chkBat = chkBat.Checked
            tBgw.chkDatMaker = chkDatMaker.Checked
            tBgw.chkCtl = chkCtl.Checked
            tBgw.chkDat = chkDat.Checked
            tBgw.txtTarget = txtTarget.Text
            tBgw.txtDat = txtDat.Text
            tBgw.txtLog = txtLog.Text
            tBgw.txtDsc = txtDsc.Text
            tBgw.txtFormat_Date = txtFormat_Date.Text
            tBgw.txtFormat_Time = txtFormat_Time.Text
            ' The text of the checked radio button in grpMode is written, exactly as it is, as the
            ' third line of every control file.
            tBgw.grpMode = mdlControl.RDB_Get_RadioButton(grpMode).Text
            tBgw.lTableName = New List(Of String)
            tBgw.lTableComments = New List(Of String)
            ' lTableName and lTableComments are parallel lists that follow the selection order.
            ' Index i of each belongs to the same table.
            For Each lvwItem As ListViewItem In lvwTable.SelectedItems
                tBgw.lTableName.Add(lvwItem.SubItems(0).Text)
                ' Line feeds are removed and the text is trimmed, so the comment stays on one line
                ' in the control file and in the batch echo lines.
                tBgw.lTableComments.Add(Replace(lvwItem.SubItems(1).Text, vbLf, "").Trim)
            Next
            ' DoWork writes the progress message here, and bgwMake_ProgressChanged shows it in the
            ' dialog.
            tBgw.sInfomation = ""

            '-- BackGroundWorker開始
            bgwMake.WorkerSupportsCancellation = True
            bgwMake.RunWorkerAsync()

            '-- ダイアログ起動
            frmDialog.lblInfo.Text = "作成を開始します。"
            frmDialog.Text = "作成中"
            ' ShowDialog blocks this handler until bgwMake_RunWorkerCompleted closes the dialog.
            ' Progress events from the worker are still handled while the dialog is open.
            frmDialog.ShowDialog()

        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    ''' <summary>保存先フォルダの値を変更際イベント</summary>
    Private Sub txtDat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDat.TextChanged
        ' Any change to the save folder overwrites the bad, discard and log folders, so those must
        ' be edited after txtDat.
        txtBad.Text = txtDat.Text
        txtDsc.Text = txtDat.Text
        txtLog.Text = txtDat.Text
    End Sub

#End Region

#Region " フォーカス設定 "

    ''' <summary>コントロール-フォーカス取得処理</summary>
    Private Sub Window_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _
        txtDat.GotFocus, txtBad.GotFocus, txtDsc.GotFocus, txtLog.GotFocus, _
        txtFormat_Date.GotFocus, txtFormat_Time.GotFocus, txtTarget.GotFocus, _
        chkBat.GotFocus, chkCtl.GotFocus, chkDat.GotFocus, chkDatMaker.GotFocus, chkOpenFolder.GotFocus, lvwTable.GotFocus, _
        rdbInsert.GotFocus, rdbAppend.GotFocus, rdbReplace.GotFocus, rdbTruncate.GotFocus

        ' Once a hint is showing, it stays until Window_LostFocus clears it.
        If tssInfo.Text <> "" Then
            Exit Sub
        End If

        ' sender is an untyped Object, so Name is resolved at run time. It is compared with the
        ' Name of each control listed in Handles.
        Dim sName As String = sender.Name.ToString
        If sName = txtDat.Name Then
            tssInfo.Text = "作成するファイル群を保存するフォルダを指定する。"
        ElseIf sName = txtBad.Name Then
            tssInfo.Text = "SQL*Loader実行時のBADファイルを出力するフォルダを指定する。※空欄時は出力しない。"
        ElseIf sName = txtDsc.Name Then
            tssInfo.Text = "SQL*Loader実行時のDSCファイルを出力するフォルダを指定する。※空欄時は出力しない。"
        ElseIf sName = txtLog.Name Then
            tssInfo.Text = "SQL*Loader実行時のLOGファイルを出力するフォルダを指定する。※空欄時は出力しない。"
        ElseIf sName = txtFormat_Date.Name Then
            tssInfo.Text = "データファイル生成時にフォーマットを変換する。"
        ElseIf sName = txtFormat_Time.Name Then
            tssInfo.Text = "データファイル生成時にフォーマットを変換する。"
        ElseIf sName = txtTarget.Name Then
            tssInfo.Text = "SQL*Loaderの対象DBを設定する。"
        ElseIf sName = chkBat.Name Then
            tssInfo.Text = "SQL*Loader起動バッチファイル(_SqlLoaderPlus.bat)を作成する。"
        ElseIf sName = chkCtl.Name Then
            tssInfo.Text = "制御ファイル(テーブル名.ctl)を作成する。"
        ElseIf sName = chkDat.Name Then
            tssInfo.Text = "データファイル(テーブル名.dat)ファイルを作成する。"
        ElseIf sName = chkDatMaker.Name Then
            tssInfo.Text = "データファイル生成バッチ(_DatMaker.bat , DatMaker.sql)を作成する。"
        ElseIf sName = chkOpenFolder.Name Then
            tssInfo.Text = "作成後、保存先フォルダを開く。"
        ElseIf sName = lvwTable.Name Then
            tssInfo.Text = "作成するテーブル名を選択する。※複数選択可能"
        ElseIf sName = rdbInsert.Name Then
            tssInfo.Text = "ロード先の表が空の場合、使用します。"
        ElseIf sName = rdbAppend.Name Then
            tssInfo.Text = "データが既に存在する場合、新しい行を表に追加します。データが存在しない場合、新しい行がロードされます。"
        ElseIf sName = rdbReplace.Name Then
            tssInfo.Text = "DELETE 文を使用して既存の行はすべて削除され、新規にデータがロードされます。"
        ElseIf sName = rdbTruncate.Name Then
            tssInfo.Text = "TRUNCATE 文を使用して既存の行はすべて削除され、新規にデータがロードされます。"
        End If
    End Sub

    ''' <summary>コントロール-フォーカス喪失処理</summary>
    Private Sub Window_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _
        txtDat.LostFocus, txtBad.LostFocus, txtDsc.LostFocus, txtLog.LostFocus, _
        txtFormat_Date.LostFocus, txtFormat_Time.LostFocus, txtTarget.LostFocus, _
        chkBat.LostFocus, chkCtl.LostFocus, chkDat.LostFocus, chkDatMaker.LostFocus, chkOpenFolder.LostFocus, lvwTable.LostFocus, _
        rdbInsert.LostFocus, rdbAppend.LostFocus, rdbReplace.LostFocus, rdbTruncate.LostFocus

        ' Clearing the hint lets the next control that gets focus show its own text.
        tssInfo.Text = ""
    End Sub

#End Region

#Region " 制御ファイル読込 "

    ''' <summary>ファイル-制御ファイル読込</summary>
    Private Sub mnuCTLReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCTLReader.Click
        Try
            ' A cancelled dialog returns an empty path. Anything that is not an existing file
            ' stops here.
            sCtlPath = Open_FileDialog(sCtlPath)
            If FS_FileExists(sCtlPath) = False Then Exit Sub

            Me.Cursor = Cursors.AppStarting
            ' The viewer is disposed by Using once ShowDialog returns.
            Using frm As New FormView
                With frm
                    ' The lists must already exist, because Read_CTL adds to them rather than
                    ' creating them.
                    .ColumnName = New List(Of String)
                    .ColumnCommnet = New List(Of String)
                    .ColumnDataType = New List(Of String)
                    .ColumnFormat = New List(Of String)
                    .GridData = New List(Of String())

                    ' Read_CTL fills the table name, the comment and the column lists, plus the
                    ' grid rows when the data file named in INFILE exists. The viewer opens only
                    ' when it returns True.
                    If Me.Read_CTL(sCtlPath, .TableName, .TableComment, .ColumnName, .ColumnCommnet, .ColumnDataType, .ColumnFormat, .GridData) Then
                        .Title = C_Title
                        .ExeName = C_ExeFile
                        .iniPath = PATH.ini
                        .Text = Me.Text & " - 制御ファイル読み込み"
                        ' The viewer opens in the same position, size and window state as this
                        ' form.
                        .Location = Me.Location
                        .WindowState = Me.WindowState
                        .Size = Me.Size
                        .ShowDialog()
                    End If
                End With
            End Using
        Catch ex As Exception
            Err_Exception(ex)
        Finally
            ' Runs on success, on failure and after the viewer closes.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " アプリケーション-処理 "

    ''' <summary>Oracle接続時イベント</summary>
    Private Sub OracleConnect_Connect(ByVal sender As Object, ByVal e As System.EventArgs) Handles OracleConnect.Connect
        ' On False, the handler returns before the list is filled or the controls are enabled.
        Dim lOraTable As New List(Of OracleTables)
        If Oracle_GetObject(OracleConnect.OracleDB, OracleConnect.User, _
                            ObjectType.Table, lOraTable) = False Then
            Exit Sub
        End If

        Dim lviTable As ListViewItem
        For Each oraTable As OracleTables In lOraTable
            ' The name becomes SubItems(0) and the added comment becomes SubItems(1), matching the
            ' two columns created in Form1_Load.
            lviTable = lvwTable.Items.Add(oraTable.Name)
            lviTable.SubItems.Add(oraTable.Comment)
        Next

        ' The target takes the form user/password@host. For example, u, p and h give "u/p@h". Both
        ' batches pass it on the command line as %TARGET%.
        txtTarget.Text = OracleConnect.User & "/" & OracleConnect.Pass & "@" & OracleConnect.Host
        ' Tables can only be chosen and files only made after a connection has filled the list.
        grpTable.Enabled = True
        grpOption.Enabled = True
        pnlMake.Enabled = True
    End Sub

    ''' <summary>Oracle切断時イベント</summary>
    Private Sub OracleConnect_DisConnect(ByVal sender As Object, ByVal e As System.EventArgs) Handles OracleConnect.DisConnect
        ' Reverses OracleConnect_Connect. The count is recomputed after Clear, so the label shows
        ' 0個.
        txtTarget.Text = ""
        lvwTable.Items.Clear()
        lblCount.Text = lvwTable.SelectedItems.Count.ToString & "個"
        grpTable.Enabled = False
        grpOption.Enabled = False
        pnlMake.Enabled = False
    End Sub

#End Region

#Region " BackGroundWorker "

    ''' <summary>
    ''' Works through the tables in tBgw and writes each requested file. The loader batch gets its
    ''' header here, then one line per table, then the end label appended after the loop.
    ''' </summary>
    Private Sub bgwMake_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwMake.DoWork
        Try
            Dim sbDATMaker_ALL As New System.Text.StringBuilder
            Dim sPath, sTable_Comments, sTableName As String

            '-- 実行バッチ作成開始
            If tBgw.chkBat Then
                sPath = FS_CombinePath(tBgw.txtDat, "_SqlLoaderPlus.bat")
                FS_DeleteFile(sPath)
            Else
                ' An empty path makes Make_File_Loader_Head return immediately.
                sPath = ""
            End If
            Me.Make_File_Loader_Head(sPath)

            ' Tables are processed in the order they were collected from the selection in
            ' btnMake_Click.
            For iCnt As Integer = 0 To tBgw.lTableName.Count - 1

                '-- 情報取得
                sTableName = tBgw.lTableName(iCnt)
                ' Both lists share this index, so the name and the comment belong to the same
                ' table.
                sTable_Comments = tBgw.lTableComments(iCnt)

                '-- 初期情報設定
                tBgw.sInfomation = "テーブル名「" & sTableName & "」を読込中です。"
                ' ReportProgress throws when WorkerReportsProgress is False, so the flag is set
                ' before every call.
                bgwMake.WorkerReportsProgress = True
                ' Resets the bar to 0 for each table and shows the message stored in
                ' tBgw.sInfomation.
                bgwMake.ReportProgress(0)
                ' Cancellation is checked before each table. Setting e.Cancel stops
                ' RunWorkerCompleted from opening the folder. Next, Get_Table reloads typTable for
                ' this table; if it returns False (failed query or no column rows), the loop ends,
                ' and the maker files and the end label are still written.
                If bgwMake.CancellationPending Then e.Cancel = True : Exit Sub

                '-- テーブル情報を取得
                If Me.Get_Table(sTableName) = False Then Exit For

                '-- ファイル作成-制御ファイル
                If tBgw.chkCtl Then Me.Make_File_CTL(sTableName, sTable_Comments)

                '-- ファイル作成-データファイル
                If tBgw.chkDat Then
                    ' Make_SQL_DAT reads typTable, so this call has to come after Get_Table for
                    ' the same table. A cancellation inside Make_File_DAT only returns from it, so
                    ' the flag is checked again here.
                    Me.Make_File_DAT(sTableName)
                    If bgwMake.CancellationPending Then e.Cancel = True : Exit Sub
                End If

                '-- ファイル作成-データファイルメーカー生成SQL
                If tBgw.chkDatMaker Then
                    ' Each table adds one block to DatMaker.sql: a comment line, spool to
                    ' <table>.dat, the SELECT, a ";" line, and spool off.
                    sbDATMaker_ALL.AppendLine("-- " & sTableName & " --")
                    ' The spool file uses the same <table>.dat name that Make_File_CTL writes
                    ' after INFILE.
                    sbDATMaker_ALL.AppendLine("spool " & sTableName & ".dat")
                    sbDATMaker_ALL.AppendLine(Me.Make_SQL_DAT(sTableName))
                    sbDATMaker_ALL.AppendLine(";")
                    sbDATMaker_ALL.AppendLine("spool off")
                End If

                '-- ファイル作成-SQL*Loader実行バッチファイル
                If tBgw.chkBat Then Me.Make_File_Loader(sTableName)

            Next

            '-- ファイル作成-データファイルメーカー
            If tBgw.chkDatMaker Then Call Me.Make_File_Maker(sbDATMaker_ALL.ToString)

            '-- 実行バッチ作成-終了ラベル
            Dim sbEnd As New System.Text.StringBuilder
            ' The end section is appended after every per-table loader line. The script finishes
            ' at the :EXIT label after PAUSE.
            sbEnd.AppendLine("@echo off")
            sbEnd.AppendLine("echo.")
            sbEnd.AppendLine("echo.")
            sbEnd.AppendLine("echo.")
            sbEnd.AppendLine("echo 処理が完了しました。")
            sbEnd.AppendLine("echo.")
            sbEnd.AppendLine("PAUSE")
            sbEnd.AppendLine(":EXIT")
            ' Appended to the same path that Make_File_Loader_Head and Make_File_Loader wrote to.
            FS_WriteText(sPath, sbEnd.ToString, True, True)

        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    Private Sub bgwMake_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwMake.ProgressChanged
        Try
            ' Runs on the form's thread and shows the message the worker stored just before its
            ' ReportProgress call.
            frmDialog.lblInfo.Text = tBgw.sInfomation
            ' Make_File_DAT reports 0 to 100 while rows are written. DoWork reports 0 at the start
            ' of each table.
            frmDialog.ProgressBar1.Value = e.ProgressPercentage
        Catch ex As Exception
            Err_Exception(ex)
        End Try
    End Sub

    Private Sub bgwMake_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwMake.RunWorkerCompleted
        Try
            ' A cancelled run does nothing here. Otherwise the save folder is opened when
            ' chkOpenFolder is checked.
            If e.Cancelled = True Then
            ElseIf chkOpenFolder.Checked Then
                Start_Shell(txtDat.Text)
            End If

            ' Closing the dialog ends the ShowDialog call in btnMake_Click.
            frmDialog.Close()

        Catch ex As Exception
            Err_Exception(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " ファイル作成処理 "

    ''' <summary>フォーマット・文字・型に合わせたSQL文を返却する</summary>
    ''' <param name="psTable">テーブル名称</param>
    Private Function Make_SQL_DAT(ByVal psTable As String) As String

        ' Builds a SELECT that returns each row as a single comma-separated string aliased sSQL,
        ' using typTable from Get_Table. For a table T with columns NAME VARCHAR2, D DATE and N
        ' NUMBER, and the mask yyyy/mm/dd, the result is '"' || REPLACE("NAME",'"','""') || '"' ||
        ' ',' || then TO_CHAR(D,'yyyy/mm/dd') || ',' || then N as sSQL from "T".
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder

        sb.Append("Select ")
        For i = 0 To UBound(typTable)
            Select Case typTable(i).DATA_TYPE
                ' Character columns are wrapped in double quotes, with any quote inside doubled.
                ' This matches OPTIONALLY ENCLOSED BY '"' in the control file and the unquoting in
                ' Read_DAT.
                Case "CHAR", "VARCHAR2", "NCHAR", "NVARCHAR2"
                    sb.Append("'""' || REPLACE(""" & typTable(i).COLUMN_NAME & """,'""','""""') || '""'")
                Case Else
                    ' A column that Get_Table gave a mask (DATE, and TIMESTAMP(n) by its first 9
                    ' characters) goes through TO_CHAR with it; the others are written as they are.
                    If typTable(i).FORMAT <> "" Then
                        sb.Append("TO_CHAR(" & typTable(i).COLUMN_NAME & ",'" & typTable(i).FORMAT & "')")
                    Else
                        sb.Append(typTable(i).COLUMN_NAME)
                    End If
            End Select

            ' The separator is added after every column. Only the one after the last column is
            ' removed below.
            sb.Append(" || ',' || " & vbCrLf)
        Next
        ' Each column adds " || ',' || " (11 characters) plus the CR LF line break (2),
        ' so removing 13 characters drops only the separator after the last column. typTable
        ' always has at least one element, so there is always one separator to remove.
        sb.Remove(sb.Length - 13, 13)

        ' Make_File_DAT reads each row through this sSQL alias.
        sb.AppendLine(" as sSQL")
        ' The table name is double-quoted, with any inner quote doubled, so Oracle matches it
        ' exactly as stored, case included.
        sb.Append(" from """ & Replace(psTable, """", """""") & """")

        Return sb.ToString
    End Function

    ''' <summary>実行バッチファイルヘッダー作成処理</summary>
    ''' <param name="psPath">作成パス</param>
    Private Sub Make_File_Loader_Head(ByVal psPath As String)

        ' Writes the start of the loader batch: drive, folder, variables, a banner, the table list
        ' and a Y/N prompt.
        Dim sb As New System.Text.StringBuilder

        ' The path is empty when chkBat is unchecked, and then no header is written.
        If psPath = "" Then Exit Sub

        '-- ヘッダー
        sb.AppendLine("@echo off")
        ' The first two characters of the save folder form a drive-switch line, for example
        ' "D:\data" gives "D:". In cmd, CD alone does not change the drive. btnMake_Click makes
        ' sure txtDat is not empty.
        sb.AppendLine(tBgw.txtDat.Substring(0, 2))
        ' The batch moves into the save folder, so control=<table>.ctl and each INFILE name are
        ' resolved there.
        sb.AppendLine("CD " & FS_AddBackSlash(tBgw.txtDat))
        ' The SQL*Loader executable path comes from the OracleConnect path settings.
        sb.AppendLine("SET ORA_SQLLDR=" & OracleConnect.OraclePath.SqlLoader)
        ' Each folder ends with a backslash, so Make_File_Loader can append file names directly.
        ' For example, D:\log\ plus T.log gives D:\log\T.log.
        sb.AppendLine("SET LOG_DIR=" & FS_AddBackSlash(tBgw.txtLog))
        sb.AppendLine("SET BAD_DIR=" & FS_AddBackSlash(tBgw.txtBad))
        sb.AppendLine("SET DSC_DIR=" & FS_AddBackSlash(tBgw.txtDsc))
        sb.AppendLine("SET TARGET=" & tBgw.txtTarget)

        '-- コメント
        sb.AppendLine()
        sb.AppendLine("echo ******************************************")
        sb.AppendLine("echo  Sql*Loader一括実行バッチ")
        sb.AppendLine("echo  Generated by SqlLoaderPlus - Syreza")
        sb.AppendLine("echo  " & C_COMMENT_URL)
        sb.AppendLine("echo ******************************************")

        '-- 気づきコメント
        sb.AppendLine("echo.")
        sb.AppendLine("echo 対象テーブル")
        ' Each selected table is echoed with its comment. The comment is escaped by Batch_Echo, so
        ' cmd does not treat its characters as commands.
        For iCnt As Integer = 0 To tBgw.lTableName.Count - 1
            sb.Append("echo   " & tBgw.lTableName(iCnt))
            If tBgw.lTableComments(iCnt) <> "" Then
                sb.Append(" (" & Batch_Echo(tBgw.lTableComments(iCnt)) & ")")
            End If
            sb.AppendLine()
        Next

        '-- 実行確認部
        sb.AppendLine("echo.")
        sb.AppendLine("echo 対象ＤＢ")
        sb.AppendLine("echo  「%TARGET%」に処理を実行しますか？ Y=実行　N=中止")
        sb.AppendLine("echo   いずれかのキーを押してください．．．")
        ' y or Y jumps to :000. n or N jumps to the :End label, since cmd labels ignore case. Any
        ' other answer also falls through to :End and exit.
        sb.AppendLine("set /p key=")
        sb.AppendLine("if ""%key%""==""y"" goto 000")
        sb.AppendLine("if ""%key%""==""Y"" goto 000")
        sb.AppendLine("if ""%key%""==""n"" goto end")
        sb.AppendLine("if ""%key%""==""N"" goto end")
        sb.AppendLine(":End")
        sb.AppendLine("exit")
        sb.AppendLine(":000")
        ' Turning echo on makes cmd show each loader command that Make_File_Loader later appends
        ' after :000.
        sb.AppendLine("echo on")

        ' DoWork deleted the old batch before calling this, so the header is the first content in
        ' the file.
        FS_WriteText(psPath, sb.ToString, True, False)
    End Sub

    ''' <summary>
    ''' The text as an echo line of a batch file shows it: cmd's ^ &amp; | &lt; &gt; are escaped
    ''' with ^, and % is written %%, so that a comment runs no command and expands no variable.
    ''' </summary>
    Private Function Batch_Echo(ByVal psText As String) As String
        ' The caret is doubled first; otherwise the carets added by the loop would be doubled as
        ' well. For example, "a&b" gives "a^&b" and "50%" gives "50%%".
        Dim sText As String = Replace(psText, "^", "^^")
        For Each sChar As String In {"&", "|", "<", ">"}
            sText = Replace(sText, sChar, "^" & sChar)
        Next
        Return Replace(sText, "%", "%%")
    End Function

    ''' <summary>テーブル単位の情報を取得</summary>
    Private Function Get_Table(ByVal psTable As String) As Boolean
        ' Reads the current user's column names, types, lengths and comments for one table into
        ' typTable. It returns False when the query fails or finds no rows.
        Dim rs As Object = Nothing

        '-- 変数設定
        Dim sb As New System.Text.StringBuilder
        sb.Append("SELECT ")
        sb.Append("      T1.COLUMN_NAME AS COLUMNNAME ")
        sb.Append(",     T1.DATA_TYPE AS DATATYPE ")
        ' Precision when it is set, otherwise the data length. A VARCHAR2(20) column has no
        ' precision, so it gets 20 and later " CHAR(20)".
        sb.Append(",     NVL(T1.DATA_PRECISION, T1.DATA_LENGTH) AS LEN ")
        sb.Append(",     T2.COMMENTS AS COMMENTS ")
        sb.Append("FROM  USER_TAB_COLUMNS T1 ")
        sb.Append(",     USER_COL_COMMENTS T2 ")
        ' The table name is compared exactly, with single quotes doubled so that they stay inside
        ' the literal.
        sb.Append("WHERE     T1.TABLE_NAME = '" & Replace(psTable, "'", "''") & "' ")
        sb.Append("AND   T2.TABLE_NAME = T1.TABLE_NAME ")
        sb.Append("AND   T1.COLUMN_NAME = T2.COLUMN_NAME ")

        ' Returned as-is on either early exit below.
        Get_Table = False
        Dim c As Integer = 0
        ' typTable is shared by Get_Table, Make_SQL_DAT and Make_File_CTL, and it is reset for
        ' every table. It always has at least element 0, so the UBound loops never see an empty
        ' array.
        ReDim typTable(c)

        '-- SQL実行
        If Oracle_ExecuteSQL(OracleConnect.OracleDB, sb.ToString, rs) = False Then
            Exit Function

        ElseIf rs.EOF Then
            ' With no rows, typTable keeps only the element created by the ReDim above. DoWork
            ' stops anyway because the result is False.
            rs.Close()
            rs = Nothing
            Exit Function
        End If

        '-- 項目ごとの設定値を取得
        Dim sType As String
        Dim lRes As Integer
        Do While rs.EOF = False
            ' The array grows by one element for each row, and c is the index of the current
            ' column.
            ReDim Preserve typTable(c)

            '------------------------------------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------------------------------------
            '-- 項目名称・コメント
            typTable(c).COLUMN_NAME = IsNothingEx(rs.Fields("COLUMNNAME").Value, "")
            typTable(c).DATA_TYPE = IsNothingEx(rs.Fields("DATATYPE").Value, "")
            ' A null length is stored as "0".
            typTable(c).LENGTH = IsNothingEx(rs.Fields("LEN").Value, "0")
            ' Both are cleared and then filled only by the type cases below. An empty CTRL_TYPE
            ' writes no type in the control file, and an empty FORMAT makes Make_SQL_DAT select
            ' the column as it is.
            typTable(c).CTRL_TYPE = ""
            typTable(c).FORMAT = ""
            ' Line feeds are removed, so the comment fits after "--" on one control-file line.
            typTable(c).COMMENTS = Replace(IsNothingEx(rs.Fields("COMMENTS").Value, ""), vbLf, "")


            '------------------------------------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------------------------------------
            '-- 型に合わせて処理
            sType = typTable(c).DATA_TYPE
            ' Only the first nine characters are compared. "TIMESTAMP(6)" and "TIMESTAMP(6) WITH
            ' TIME ZONE" both start with "TIMESTAMP" and reach that case.
            Select Case Mid(sType, 1, 9)
                '------------------------------------------------------------------------------------------------------------------------
                '-- 文字列型
                Case "CHAR", "VARCHAR2"
                    ' A VARCHAR2 of length 20 gets " CHAR(20)". Read_CTL later recognizes this
                    ' through the '" CHAR(' marker.
                    typTable(c).CTRL_TYPE = " CHAR(" & typTable(c).LENGTH & ")"

                    '------------------------------------------------------------------------------------------------------------------------
                    '-- 数値型
                Case "NUMBER"

                ' NUMBER, NCHAR and NVARCHAR2 columns get neither a control-file type nor a
                ' format.
                Case "NCHAR", "NVARCHAR2"

                    '------------------------------------------------------------------------------------------------------------------------
                    '-- 日付型
                Case "DATE"
                    ' The same mask is used in TO_CHAR for the data file and in the control file,
                    ' so the text written out is parsed back with the same pattern.
                    typTable(c).FORMAT = tBgw.txtFormat_Date
                    typTable(c).CTRL_TYPE = " DATE """ & tBgw.txtFormat_Date & """"

                Case "TIMESTAMP"
                    ' "TIMESTAMP(3)" is reduced to "3", which turns the default mask "yyyy/mm/dd
                    ' hh24:mi:ss.ff(n)" into "yyyy/mm/dd hh24:mi:ss.ff3". "TIMESTAMP(6) WITH TIME
                    ' ZONE" leaves "6 WITH TIME ZONE", which is not numeric.
                    sType = Replace(sType, "TIMESTAMP", "")
                    sType = Replace(sType, "(", "")
                    sType = Replace(sType, ")", "")
                    If IsNumber(sType) Then
                        typTable(c).FORMAT = Replace(tBgw.txtFormat_Time, "(n)", sType)
                        typTable(c).CTRL_TYPE = " TIMESTAMP """ & typTable(c).FORMAT & """"
                    Else
                        ' With no usable precision, FORMAT stays empty, so the data file holds the
                        ' column without TO_CHAR.
                        typTable(c).CTRL_TYPE = " TIMESTAMP"
                    End If

                    '------------------------------------------------------------------------------------------------------------------------
                    '-- 上記以外は未サポート
                Case Else
                    ' Get_Table runs on the BackgroundWorker, so the question is asked on the form's
                    ' thread, where the progress dialog runs.
                    lRes = Me.Invoke(Function() MsgBox("未サポートの型を検出しました。" & vbNewLine & psTable & "." & typTable(c).COLUMN_NAME & "(" & typTable(c).DATA_TYPE & ")" & vbNewLine & "処理を続行しますか？", MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, C_Title))
                    ' Answering No stops reading, but the columns read so far stay in typTable and
                    ' the function still returns True. Answering Yes keeps the column without a
                    ' type or format.
                    If lRes = MsgBoxResult.No Then Exit Do


            End Select

            c = c + 1
            rs.MoveNext()
        Loop

        rs.Close()
        rs = Nothing

        ' Reached after all rows, or after a No answer to the unsupported-type question.
        Get_Table = True
    End Function

    ''' <summary>制御ファイルを作成する</summary>
    ''' <param name="psTable">テーブル名</param>
    ''' <param name="psComments">テーブルコメント</param>
    Private Sub Make_File_CTL(ByVal psTable As String, ByVal psComments As String)

        ' Writes <table>.ctl from typTable and tBgw: a header, the field rules, then one line per
        ' column in typTable order.
        Dim i As Integer
        Dim sPath As String
        Dim sb As New System.Text.StringBuilder

        ' Placed in the save folder next to the data file, which is where the batch changes into
        ' before running.
        sPath = FS_CombinePath(tBgw.txtDat, psTable & ".ctl")

        '-- 先頭３行
        sb.AppendLine("LOAD DATA")
        ' This INFILE name must be the name of the .dat file written by Make_File_DAT, case
        ' included, because the loader resolves it relative to the batch's working folder.
        sb.AppendLine("INFILE '" & psTable & ".dat'")
        ' The load-mode line, taken from the radio button text copied in btnMake_Click.
        sb.AppendLine(tBgw.grpMode)
        ' The table name is written unquoted here, while the column names below are double-quoted.
        sb.Append("INTO TABLE " & psTable)
        If psComments <> "" Then
            sb.Append(vbTab & vbTab & vbTab & "-- " & psComments)
        End If
        sb.AppendLine()
        ' Comma-separated fields that may be enclosed in double quotes, the same shape that
        ' Make_SQL_DAT produces.
        sb.AppendLine("FIELDS TERMINATED BY ""," & """ OPTIONALLY ENCLOSED BY '""'")
        ' With TRAILING NULLCOLS, SQL*Loader loads missing trailing fields as null.
        sb.AppendLine("TRAILING NULLCOLS")
        sb.AppendLine("(")

        '-- 項目別
        For i = 0 To UBound(typTable)
            ' For example, a VARCHAR2(20) NAME column produces "  \"NAME\" CHAR(20)," and the last
            ' column gets no comma.
            sb.Append("  """ & typTable(i).COLUMN_NAME & """")
            If typTable(i).CTRL_TYPE <> "" Then
                sb.Append(typTable(i).CTRL_TYPE)
            End If
            If i <> UBound(typTable) Then
                sb.Append(",")
            End If
            ' The comment comes after tabs and "--", which Read_CTL uses to split it from the
            ' column.
            If typTable(i).COMMENTS <> "" Then
                sb.Append(vbTab & vbTab & vbTab & "-- " & typTable(i).COMMENTS)
            End If
            sb.AppendLine()
        Next

        '-- フッダー
        sb.AppendLine(")")

        ' The old file is deleted before the new one is written.
        FS_DeleteFile(sPath)
        FS_WriteText(sPath, sb.ToString, False, False)
    End Sub

    ''' <summary>データファイルを作成する</summary>
    Private Sub Make_File_DAT(ByVal psTable As String)

        ' Runs the query from Make_SQL_DAT and writes one line per row to <table>.dat, reporting
        ' progress and honoring cancellation.
        Dim sPath As String
        Dim rs As Object
        Dim sb As System.Text.StringBuilder
        Dim sSQL As String
        Dim i, iMax As Integer

        '-- データファイル削除
        sPath = FS_CombinePath(tBgw.txtDat, psTable & ".dat")
        rs = Nothing
        ' The old file is deleted first, so a failed query or an empty table leaves no data file
        ' behind.
        FS_DeleteFile(sPath)

        ' Relies on typTable having been filled by Get_Table for this same table.
        sSQL = Make_SQL_DAT(psTable)

        If Oracle_ExecuteSQL(OracleConnect.OracleDB, sSQL, rs) = False Then
            Exit Sub

        ElseIf rs.EOF Then
            rs.Close()
            rs = Nothing
            Exit Sub

        Else
            ' The row count is the denominator for the progress percentage. The EOF check above
            ' means at least one row exists.
            iMax = rs.RecordCount
        End If

        tBgw.sInfomation = "テーブル名「" & psTable & "」を出力中です。"
        bgwMake.WorkerReportsProgress = True
        bgwMake.ReportProgress(0)

        '-- 項目ごとに出力
        i = 0
        sb = New System.Text.StringBuilder
        Do While rs.EOF = False
            bgwMake.WorkerReportsProgress = True
            ' For example, 50 rows written out of 200 gives 25. i counts rows already written, so
            ' the last report is below 100.
            bgwMake.ReportProgress(CInt((i / iMax) * 100))
            ' On cancellation, the method returns without writing the file, which was already
            ' deleted above.
            If bgwMake.CancellationPending Then
                rs.Close()
                rs = Nothing
                Exit Sub
            End If

            ' Each row's sSQL string becomes one line.
            sb.Append(IsNothingEx(rs.Fields("sSQL").Value, "") & vbCrLf)
            i = i + 1
            rs.MoveNext()
        Loop

        ' The final CR LF is removed, so the file does not end with an empty line. At least one
        ' row was appended.
        sb.Remove(sb.Length - 2, 2)
        FS_WriteText(sPath, sb.ToString, True, True)
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>SQL*Loader起動バッチファイルを作成する</summary>
    ''' <param name="psTable">テーブル名</param>
    Private Sub Make_File_Loader(ByVal psTable As String)

        ' Adds one SQL*Loader command per table after the batch header, using the variables the
        ' header set.
        Dim sb As New System.Text.StringBuilder
        Dim sPath As String

        '-- 実行バッチ
        sPath = FS_CombinePath(tBgw.txtDat, "_SqlLoaderPlus.bat")
        ' For a table T with the log and bad folders set and the discard folder empty:
        ' %ORA_SQLLDR% %TARGET% control=T.ctl log=%LOG_DIR%T.log bad=%BAD_DIR%T.bad
        sb.Append("%ORA_SQLLDR%")
        sb.Append(" %TARGET%")
        sb.Append(" control=" & psTable & ".ctl")

        ' An empty folder leaves out the matching option, as the focus hint for that box says.
        If tBgw.txtLog <> "" Then
            sb.Append(" log=%LOG_DIR%" & psTable & ".log")
        End If
        If tBgw.txtBad <> "" Then
            sb.Append(" bad=%BAD_DIR%" & psTable & ".bad")
        End If
        If tBgw.txtDsc <> "" Then
            sb.Append(" discard=%DSC_DIR%" & psTable & ".dsc")
        End If

        sb.AppendLine()

        FS_WriteText(sPath, sb.ToString, True, False)
    End Sub

    ''' <summary>データメーカーを作成する</summary>
    ''' <param name="psDatMaker">データメーカーSQL文</param>
    Private Sub Make_File_Maker(ByVal psDatMaker As String)

        ' Writes two files: _DatMaker.bat, which asks for confirmation and runs SQL*Plus, and
        ' DatMaker.sql, which holds the SQL*Plus settings plus the per-table spool blocks built in
        ' DoWork.
        Dim sb As New System.Text.StringBuilder
        Dim sMakerBat, sMakerSQL As String
        sMakerBat = FS_CombinePath(tBgw.txtDat, "_DatMaker.bat")
        sMakerSQL = FS_CombinePath(tBgw.txtDat, "DatMaker.sql")

        '-- データファイル作成用一括バッチ
        '---- ヘッダー
        sb.AppendLine("@echo off")
        ' The SQL*Plus executable path comes from the OracleConnect path settings.
        sb.AppendLine("SET ORA_SQLPLS=" & OracleConnect.OraclePath.SqlPlus)
        sb.AppendLine("SET TARGET=" & tBgw.txtTarget)

        '---- コメント
        sb.AppendLine()
        sb.AppendLine("echo ******************************************")
        sb.AppendLine("echo  Sql*Loaderデータ作成バッチ")
        sb.AppendLine("echo  Generated by SqlLoaderPlus - Syreza")
        sb.AppendLine("echo  " & C_COMMENT_URL)
        sb.AppendLine("echo ******************************************")

        '---- 実行確認部
        sb.AppendLine("echo.")
        sb.AppendLine("echo 対象テーブル")
        For iCnt As Integer = 0 To tBgw.lTableName.Count - 1
            sb.Append("echo   " & tBgw.lTableName(iCnt))
            If tBgw.lTableComments(iCnt) <> "" Then
                sb.Append(" (" & Batch_Echo(tBgw.lTableComments(iCnt)) & ")")
            End If
            sb.AppendLine()
        Next
        sb.AppendLine("echo.")
        sb.AppendLine("echo 対象ＤＢ")
        sb.AppendLine("echo  「%TARGET%」からデータファイルを作成しますか？ Y=実行　N=中止")
        sb.AppendLine("echo   いずれかのキーを押してください．．．")
        sb.AppendLine("set /p key=")
        sb.AppendLine("if ""%key%""==""y"" goto 000")
        sb.AppendLine("if ""%key%""==""Y"" goto 000")
        sb.AppendLine("if ""%key%""==""n"" goto end")
        sb.AppendLine("if ""%key%""==""N"" goto end")
        sb.AppendLine(":End")
        sb.AppendLine("exit")
        sb.AppendLine(":000")
        ' After the prompt, SQL*Plus is started with %TARGET% and runs DatMaker.sql by its
        ' relative name.
        sb.AppendLine("echo on")

        '---- 実行バッチ
        sb.AppendLine("%ORA_SQLPLS% %TARGET% ""@DatMaker.sql""")

        '---- フッダー
        sb.AppendLine("@echo off")
        sb.AppendLine("echo.")
        sb.AppendLine("echo.")
        sb.AppendLine("echo.")
        sb.AppendLine("echo 処理が完了しました。")
        sb.AppendLine("echo.")
        sb.AppendLine("PAUSE")
        sb.AppendLine(":EXIT")

        ' Written in one call, with the same flags Make_File_CTL uses. No earlier delete is needed
        ' here.
        FS_WriteText(sMakerBat, sb.ToString, False, False)

        '-- データファイル作成用SQL
        sb = New System.Text.StringBuilder
        ' SQL*Plus settings for spooling raw rows: pagesize 0 drops headings, a long line size
        ' prevents wrapping, trimspool removes trailing blanks, feedback and verify off remove
        ' extra messages, and termout off keeps query output off the screen while spooling.
        sb.AppendLine("set pagesize 0")
        sb.AppendLine("set linesize 32767")
        sb.AppendLine("set trimspool on")
        sb.AppendLine("set feedback off")
        sb.AppendLine("set verify off")
        sb.AppendLine("set termout off")
        ' The spool blocks appended in DoWork, one per table, in selection order.
        sb.Append(psDatMaker)
        sb.AppendLine("set termout on")
        ' exit closes SQL*Plus, so the batch moves on to its completion message.
        sb.AppendLine("exit")
        sb.AppendLine(";")

        FS_WriteText(sMakerSQL, sb.ToString, False, False)
    End Sub

#End Region


#Region " INI読込・書込 "

    ''' <summary>起動時のInit処理</summary>
    Private Sub Load_ini_Setting()

        '-- 初期設定-Initialize
        Init_Application_Setting(Me)
        ' Defaults are set before the ini file is read, so any value saved in the ini replaces
        ' them.
        txtFormat_Date.Text = "yyyy/mm/dd"
        ' "(n)" is a placeholder that Get_Table replaces with the precision of a TIMESTAMP(n)
        ' column.
        txtFormat_Time.Text = "yyyy/mm/dd hh24:mi:ss.ff(n)"
        chkBat.Checked = True
        chkCtl.Checked = True
        chkDat.Checked = True
        chkOpenFolder.Checked = True
        rdbInsert.Checked = True

        '-- 初期設定の上書き
        Get_Application_Setting(grpOption, PATH.ini, Nothing)
        ' Two default widths, one for each of the two list columns.
        Get_ini_ListView_Width(lvwTable, "90|121", PATH.ini)

        '-- チェックーフォルダ情報
        If FS_DirectoryExists(txtDat.Text) = False Then
            txtDat.Text = "C:\"
        End If

        '-- チェックーImputの有効不効
        pnlCtl.Enabled = chkCtl.Checked
        pnlBat.Enabled = chkBat.Checked
    End Sub

#End Region

#Region " 入力チェック "

    ''' <summary>フォルダが存在する事を確認</summary>
    Private Function Check_Folder(ByVal sPath As String, ByVal sType As String) As Boolean

        ' Returns True when the path is empty, already exists, or is created after the user
        ' agrees. Otherwise it shows a message and returns False.
        Dim iChk As Integer
        Check_Folder = False

        If sPath = "" Then Return True

        If FS_DirectoryExists(sPath) = False Then
            iChk = MsgBox(sType & "ファイルの出力先が存在しません。" & vbNewLine & _
                          "フォルダを作成しますか？", _
                          MsgBoxStyle.Question Or MsgBoxStyle.YesNo, C_Title)

            ' A failed creation is treated like a No answer.
            If iChk = MsgBoxResult.Yes Then
                If FS_CreateDirectory(sPath) = False Then
                    iChk = MsgBoxResult.No
                End If
            End If

            ' Returns the False set at the start of the function.
            If iChk = MsgBoxResult.No Then
                MsgBox(sType & "ファイルの出力先を設定しなおしてください。", _
                       MsgBoxStyle.Exclamation, C_Title)
                Exit Function
            End If

        End If

        Return True
    End Function

#End Region

#Region " ファイル選択 "

    ''' <summary>ファイル選択ダイアログを表示する</summary>
    ''' <param name="sPath">現在選択されているファイル</param>
    Private Function Open_FileDialog(ByVal sPath As String) As String

        Dim sRes As String
        Dim diaOpen As New OpenFileDialog

        sRes = ""

        '-- 初期ファイル設定
        With diaOpen
            ' The starting folder and file name come from the last opened path. The first time,
            ' that path is empty.
            .InitialDirectory = FS_ParentPath(sPath)
            .FileName = FS_FileName(sPath, True)
            .Filter = "制御ファイル (*.ctl)|*.ctl"
            .Title = "ファイルを開く"

            If .ShowDialog() = DialogResult.OK Then
                sRes = .FileName
            Else
                sRes = ""
            End If
        End With

        '-- リソース解放
        diaOpen = Nothing

        Return sRes
    End Function

#End Region

#Region " ファイル読込 "

    ''' <summary>CTLファイルの指定されたパス情報を読み込む</summary>
    ''' <param name="sPath">読み込むパス</param>
    ''' <param name="sTableName">テーブル名</param>
    ''' <param name="sTableComment">テーブルコメント</param>
    ''' <param name="lColumnName">項目名</param>
    ''' <param name="lColumnCommnet">項目コメント</param>
    ''' <param name="lColumnDataType">項目型</param>
    ''' <param name="lColumnFormat">項目フォーマット</param>
    ''' <param name="lGridData">項目値</param>
    Private Function Read_CTL(ByVal sPath As String, ByRef sTableName As String, ByRef sTableComment As String, _
                              ByRef lColumnName As List(Of String), ByRef lColumnCommnet As List(Of String), ByRef lColumnDataType As List(Of String), ByRef lColumnFormat As List(Of String), _
                              ByRef lGridData As List(Of String())) As Boolean
        ' Parses the layout that Make_File_CTL writes: the text is split on CR LF, the INFILE and
        ' INTO TABLE lines are found in a first pass, and the column lines in a second.
        Dim sDATPath As String = ""
        Dim lstItem() As String = Split(FS_ReadText(sPath), vbCrLf)

        '-- テーブル情報を作成
        For iCnt As Integer = 0 To lstItem.Length - 1
            ' The text between the first pair of single quotes is the data file name, taken
            ' relative to the control file's folder. For example, "INFILE 'T.dat'" in D:\x\T.ctl
            ' gives D:\x\T.dat.
            If lstItem(iCnt).IndexOf("INFILE ") >= 0 Then
                Dim lSplit() As String = Split(lstItem(iCnt), "'")
                sDATPath = FS_CombinePath(FS_ParentPath(sPath), lSplit(1))
            End If

            If lstItem(iCnt).IndexOf("INTO TABLE ") >= 0 Then
                Dim iPosi, iSpace As Integer
                ' 11 is the length of "INTO TABLE ", so the table name starts right after it.
                iSpace = lstItem(iCnt).IndexOf("INTO TABLE ") + 11
                iPosi = lstItem(iCnt).IndexOf("--")
                ' A "--" after the name holds the table comment that Make_File_CTL appends after
                ' tabs.
                If iPosi > 0 Then
                    ' For example, "INTO TABLE T" followed by three tabs and "-- Orders" gives the
                    ' table name T and the comment Orders once tabs and spaces are removed.
                    sTableName = lstItem(iCnt).Substring(iSpace, iPosi - iSpace)
                    sTableName = Replace(sTableName, vbTab, "").Trim
                    sTableComment = lstItem(iCnt).Substring(iPosi + 2)
                    sTableComment = Replace(sTableComment, vbTab, "").Trim
                Else
                    sTableName = lstItem(iCnt).Substring(iSpace).Trim
                    sTableComment = ""
                End If

            End If
        Next

        '-- 項目情報を作成
        Dim bRead As Boolean = False
        ' Column lines are those after the "(" line and before the first line that is just ")".
        ' bRead is set at the end of the pass for the "(" line, so that line itself is not parsed.
        For iCnt As Integer = 0 To lstItem.Length - 1
            If lstItem(iCnt).Trim = ")" Then
                Exit For

            ElseIf bRead Then
                Dim sColumn, sComment, sType, sFormat As String
                Dim iSQ, iEq As Integer
                sColumn = ""
                sComment = ""
                sType = ""
                sFormat = ""

                '-- 項目-項目名
                iSQ = InStr(lstItem(iCnt), """")
                iEq = InStr(iSQ + 1, lstItem(iCnt), """")
                If iSQ < iEq Then
                    ' InStr is 1-based while Substring is 0-based. For the line `  "COL"
                    ' CHAR(20),` iSQ is 3 and iEq is 7, and Substring(3, 3) returns COL.
                    sColumn = lstItem(iCnt).Substring(iSQ, iEq - iSQ - 1)
                End If

                '-- 項目-項目型
                If lstItem(iCnt).IndexOf(""" CHAR(") >= 0 Then
                    ' A line containing the '" CHAR(' marker is typed CHAR, so Read_DAT removes
                    ' its quotes.
                    sType = "CHAR"

                ElseIf lstItem(iCnt).IndexOf(""" DATE """) >= 0 Then
                    ' The second quoted pair on a DATE line is the format mask that Make_File_CTL
                    ' writes after DATE.
                    iSQ = InStr(iEq + 1, lstItem(iCnt), """")
                    iEq = InStr(iSQ + 1, lstItem(iCnt), """")
                    If iSQ < iEq Then
                        sType = "DATE"
                        sFormat = lstItem(iCnt).Substring(iSQ, iEq - iSQ - 1)
                    End If

                End If

                '-- 項目-項目コメント
                iSQ = lstItem(iCnt).IndexOf("--")
                ' "--" is treated as a comment only from position 2 onward. In lines from
                ' Make_File_CTL it always follows the column text and tabs.
                If iSQ >= 2 Then
                    sComment = lstItem(iCnt).Substring(iSQ + 2).Trim
                    sComment = Replace(sComment, vbTab, "")
                End If

                '-- リスト設定
                lColumnName.Add(sColumn)
                ' The four lists get one entry per column line, so they stay parallel even when
                ' some values are empty.
                lColumnCommnet.Add(sComment)
                lColumnDataType.Add(sType)
                lColumnFormat.Add(sFormat)

            End If

            ' The "(" line switches on column reading for the lines that follow it.
            If lstItem(iCnt).Trim = "(" Then
                bRead = True
            End If
        Next

        ' Without the data file, the viewer still opens with the column information and no grid
        ' rows.
        If FS_FileExists(sDATPath) = False Then Return True
        If Read_DAT(sDATPath, lColumnName, lColumnDataType, lGridData) = False Then Exit Function

        Return True
    End Function

    ''' <summary>データファイルの情報を読み込む</summary>
    Private Function Read_DAT(ByVal sPath As String, _
                              ByVal lColumnName As List(Of String), ByVal lColumnDataType As List(Of String), _
                              ByRef lGridData As List(Of String())) As Boolean


        ' Splits each data-file line into fields. Types missing from the control file are inferred
        ' from the first line, quotes are removed from CHAR fields, and every row is collected
        ' into lGridData.
        Dim lColumnLen As Integer
        Dim lItems As New List(Of String())

        Dim sDAT As String = FS_ReadText(sPath)
        Dim lstItem() As String = Split(sDAT, vbCrLf)

        lColumnLen = 0
        '-- ファイル展開
        For iRow As Integer = 0 To lstItem.Length - 1
            '-- データ展開
            Dim lData() As String = Get_LineSplit(lstItem(iRow))

            '-- データチェック
            If lData Is Nothing Then Continue For

            '-- データ設定
            For iCnt As Integer = 0 To lData.Length - 1
                ' Only the first line sets lColumnLen and infers missing types: a quoted value
                ' means CHAR, any other non-empty value means NUMBER, and an empty value leaves
                ' the type empty. The List is a reference type, so these changes reach the
                ' caller's list even though it is passed ByVal.
                If iRow = 0 Then

                    '-- 項目数設定
                    lColumnLen = lData.Length

                    '-- 項目単位で型設定
                    If lColumnDataType(iCnt) = "" Then
                        If lData(iCnt) = "" Then
                            lColumnDataType(iCnt) = ""

                        ElseIf lData(iCnt).Substring(0, 1) = """" And lData(iCnt).Substring(lData(iCnt).Length - 1, 1) = """" Then
                            lColumnDataType(iCnt) = "CHAR"
                        Else
                            lColumnDataType(iCnt) = "NUMBER"
                        End If
                    End If
                End If

                '-- 文字列項目の場合、"を削除する (a doubled quote inside stands for one, as Make_SQL_DAT writes it)
                If lData(iCnt).Length - 2 >= 0 And lColumnDataType(iCnt) = "CHAR" Then
                    ' For example, the field "a""b" with its outer quotes becomes a"b.
                    lData(iCnt) = lData(iCnt).Substring(1, lData(iCnt).Length - 2).Replace("""""", """")
                End If
            Next

            '-- リスト設定
            ReDim Preserve lData(lColumnLen)
            ' After the ReDim to upper bound lColumnLen, each row has lColumnLen + 1 elements. For
            ' example, a row with 3 fields gets a fourth element that is Nothing.
            lItems.Add(lData)
        Next

        ' The collected rows replace whatever list the caller passed in.
        lGridData = lItems
        Return True
    End Function

    ''' <summary>SQL*Loaderデータの行をカンマ単位にて分ける</summary>
    ''' <param name="sLine">文字列</param>
    Private Function Get_LineSplit(ByVal sLine As String) As String()

        ' Splits one line at commas, but skips any comma found after an opening quote that
        ' Get_PairChar reports. In that case the comma search restarts after the matching closing
        ' quote.
        Dim str() As String = Nothing
        Dim iPosiStart, iPosiEnd As Integer
        Dim iQSPosi, iQEPosi As Integer
        Dim iStrPosi As Integer
        Dim iCnt As Integer
        Dim bMatch As Boolean

        iPosiStart = 0
        iStrPosi = 0
        iQSPosi = 0
        iQEPosi = 0
        iCnt = 0
        Do
            bMatch = False

            '-- カンマチェック
            iPosiEnd = sLine.IndexOf(",", iPosiStart)

            '-- 開始カンマがダブルクォーテーションで囲まれているか確認
            If Get_PairChar(iPosiStart, sLine, """", """", iQSPosi, iQEPosi) = True Then
                ' When no comma is left, or the next comma comes before the quote pair, that comma
                ' ends the current field.
                If iPosiEnd = -1 Then
                    bMatch = True
                ElseIf iPosiEnd < iQSPosi Then
                    bMatch = True
                Else
                    ' The comma lies inside the quotes, so the next search starts after the
                    ' closing quote. iStrPosi stays where it is, so the field keeps its quotes.
                    iPosiStart = iQEPosi + 1
                End If
            Else
                bMatch = True
            End If

            '-- 文字列切り取り
            If bMatch Then
                ' The array grows by one element for each field found.
                ReDim Preserve str(iCnt)

                If iPosiEnd = -1 Then
                    '-- 終了カンマ取得できなかったら最後にたどり着いている。
                    str(iCnt) = sLine.Substring(iStrPosi)
                    Exit Do

                Else
                    ' For `"a,b",1` the first field is `"a,b"` with its quotes, and the remaining
                    ' text gives 1 through the no-comma branch.
                    str(iCnt) = sLine.Substring(iStrPosi, iPosiEnd - iStrPosi)
                    iPosiStart = iPosiEnd + 1
                    iStrPosi = iPosiStart
                    iCnt = iCnt + 1
                End If

            End If
        Loop

        Return str
    End Function

#End Region


#Region "リスト変更"

    Private Sub lvwTable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwTable.SelectedIndexChanged
        ' Keeps the "<n>個" count in step with the selection, including changes made by the
        ' select-all, clear and reverse buttons.
        lblCount.Text = lvwTable.SelectedItems.Count.ToString & "個"
    End Sub

#End Region


End Class
