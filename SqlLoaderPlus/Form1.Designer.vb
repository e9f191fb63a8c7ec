<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits Syreza.FormEx

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCTLReader = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.grpTable = New System.Windows.Forms.GroupBox()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.btnReverse = New System.Windows.Forms.Button()
        Me.btnCanAll = New System.Windows.Forms.Button()
        Me.btnSelAll = New System.Windows.Forms.Button()
        Me.lvwTable = New Syreza.ListViewEx()
        Me.pnlMake = New System.Windows.Forms.Panel()
        Me.btnMake = New System.Windows.Forms.Button()
        Me.chkOpenFolder = New System.Windows.Forms.CheckBox()
        Me.grpOption = New System.Windows.Forms.GroupBox()
        Me.pnlCtl = New System.Windows.Forms.Panel()
        Me.grpMode = New System.Windows.Forms.GroupBox()
        Me.rdbTruncate = New System.Windows.Forms.RadioButton()
        Me.rdbReplace = New System.Windows.Forms.RadioButton()
        Me.rdbAppend = New System.Windows.Forms.RadioButton()
        Me.rdbInsert = New System.Windows.Forms.RadioButton()
        Me.grpFormat = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFormat_Time = New System.Windows.Forms.TextBox()
        Me.txtFormat_Date = New System.Windows.Forms.TextBox()
        Me.pnlBat = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDsc = New Syreza.TextBoxBrowser()
        Me.txtBad = New Syreza.TextBoxBrowser()
        Me.txtLog = New Syreza.TextBoxBrowser()
        Me.txtTarget = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDat = New Syreza.TextBoxBrowser()
        Me.chkBat = New System.Windows.Forms.CheckBox()
        Me.chkDatMaker = New System.Windows.Forms.CheckBox()
        Me.chkDat = New System.Windows.Forms.CheckBox()
        Me.chkCtl = New System.Windows.Forms.CheckBox()
        Me.grpHost = New System.Windows.Forms.GroupBox()
        Me.OracleConnect = New Syreza.OracleConnect()
        Me.bgwMake = New System.ComponentModel.BackgroundWorker()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmsTaskTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsTaskTrayWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1.SuspendLayout()
        Me.grpTable.SuspendLayout()
        Me.pnlMake.SuspendLayout()
        Me.grpOption.SuspendLayout()
        Me.pnlCtl.SuspendLayout()
        Me.grpMode.SuspendLayout()
        Me.grpFormat.SuspendLayout()
        Me.pnlBat.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.grpHost.SuspendLayout()
        Me.cmsTaskTray.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOption, Me.mnuTools, Me.mnuVersion})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(588, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuOption
        '
        Me.mnuOption.Name = "mnuOption"
        Me.mnuOption.Size = New System.Drawing.Size(81, 20)
        Me.mnuOption.Text = "環境設定(&P)"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCTLReader})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(62, 20)
        Me.mnuTools.Text = "ツール(&T)"
        '
        'mnuCTLReader
        '
        Me.mnuCTLReader.Name = "mnuCTLReader"
        Me.mnuCTLReader.Size = New System.Drawing.Size(178, 22)
        Me.mnuCTLReader.Text = "制御ファイル読み込み"
        '
        'mnuVersion
        '
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(103, 20)
        Me.mnuVersion.Text = "バージョン情報(&A)"
        '
        'grpTable
        '
        Me.grpTable.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTable.Controls.Add(Me.lblCount)
        Me.grpTable.Controls.Add(Me.btnReverse)
        Me.grpTable.Controls.Add(Me.btnCanAll)
        Me.grpTable.Controls.Add(Me.btnSelAll)
        Me.grpTable.Controls.Add(Me.lvwTable)
        Me.grpTable.Location = New System.Drawing.Point(0, 80)
        Me.grpTable.Name = "grpTable"
        Me.grpTable.Size = New System.Drawing.Size(298, 334)
        Me.grpTable.TabIndex = 2
        Me.grpTable.TabStop = False
        Me.grpTable.Text = "テーブル一覧"
        '
        'lblCount
        '
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCount.Location = New System.Drawing.Point(240, 312)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(52, 16)
        Me.lblCount.TabIndex = 4
        Me.lblCount.Text = "Label8"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnReverse
        '
        Me.btnReverse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReverse.Location = New System.Drawing.Point(239, 69)
        Me.btnReverse.Name = "btnReverse"
        Me.btnReverse.Size = New System.Drawing.Size(52, 23)
        Me.btnReverse.TabIndex = 3
        Me.btnReverse.Text = "反転"
        Me.btnReverse.UseVisualStyleBackColor = True
        '
        'btnCanAll
        '
        Me.btnCanAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCanAll.Location = New System.Drawing.Point(239, 42)
        Me.btnCanAll.Name = "btnCanAll"
        Me.btnCanAll.Size = New System.Drawing.Size(52, 23)
        Me.btnCanAll.TabIndex = 2
        Me.btnCanAll.Text = "全解除"
        Me.btnCanAll.UseVisualStyleBackColor = True
        '
        'btnSelAll
        '
        Me.btnSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelAll.Location = New System.Drawing.Point(239, 15)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(52, 23)
        Me.btnSelAll.TabIndex = 1
        Me.btnSelAll.Text = "全選択"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'lvwTable
        '
        Me.lvwTable.AllowDeleteRow = True
        Me.lvwTable.AllowDrop = True
        Me.lvwTable.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwTable.ClickedIndex = -1
        Me.lvwTable.FileDrop = True
        Me.lvwTable.FileDropFilter = "*"
        Me.lvwTable.FullRowSelect = True
        Me.lvwTable.HideSelection = False
        Me.lvwTable.Location = New System.Drawing.Point(8, 16)
        Me.lvwTable.Name = "lvwTable"
        Me.lvwTable.Size = New System.Drawing.Size(228, 314)
        Me.lvwTable.TabIndex = 0
        Me.lvwTable.UseCompatibleStateImageBehavior = False
        Me.lvwTable.View = System.Windows.Forms.View.Details
        '
        'pnlMake
        '
        Me.pnlMake.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMake.Controls.Add(Me.btnMake)
        Me.pnlMake.Controls.Add(Me.chkOpenFolder)
        Me.pnlMake.Location = New System.Drawing.Point(340, 380)
        Me.pnlMake.Name = "pnlMake"
        Me.pnlMake.Size = New System.Drawing.Size(244, 33)
        Me.pnlMake.TabIndex = 4
        '
        'btnMake
        '
        Me.btnMake.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMake.Location = New System.Drawing.Point(168, 4)
        Me.btnMake.Name = "btnMake"
        Me.btnMake.Size = New System.Drawing.Size(75, 29)
        Me.btnMake.TabIndex = 1
        Me.btnMake.Text = "作成"
        Me.btnMake.UseVisualStyleBackColor = True
        '
        'chkOpenFolder
        '
        Me.chkOpenFolder.AutoSize = True
        Me.chkOpenFolder.Location = New System.Drawing.Point(4, 8)
        Me.chkOpenFolder.Name = "chkOpenFolder"
        Me.chkOpenFolder.Size = New System.Drawing.Size(162, 16)
        Me.chkOpenFolder.TabIndex = 0
        Me.chkOpenFolder.Text = "作成後、保存フォルダを開く。"
        Me.chkOpenFolder.UseVisualStyleBackColor = True
        '
        'grpOption
        '
        Me.grpOption.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOption.Controls.Add(Me.pnlCtl)
        Me.grpOption.Controls.Add(Me.pnlBat)
        Me.grpOption.Controls.Add(Me.Label1)
        Me.grpOption.Controls.Add(Me.txtDat)
        Me.grpOption.Controls.Add(Me.chkBat)
        Me.grpOption.Controls.Add(Me.chkDatMaker)
        Me.grpOption.Controls.Add(Me.chkDat)
        Me.grpOption.Controls.Add(Me.chkCtl)
        Me.grpOption.Location = New System.Drawing.Point(302, 28)
        Me.grpOption.Name = "grpOption"
        Me.grpOption.Size = New System.Drawing.Size(286, 348)
        Me.grpOption.TabIndex = 3
        Me.grpOption.TabStop = False
        Me.grpOption.Text = "オプション"
        '
        'pnlCtl
        '
        Me.pnlCtl.Controls.Add(Me.grpMode)
        Me.pnlCtl.Controls.Add(Me.grpFormat)
        Me.pnlCtl.Location = New System.Drawing.Point(20, 52)
        Me.pnlCtl.Name = "pnlCtl"
        Me.pnlCtl.Size = New System.Drawing.Size(262, 124)
        Me.pnlCtl.TabIndex = 3
        '
        'grpMode
        '
        Me.grpMode.Controls.Add(Me.rdbTruncate)
        Me.grpMode.Controls.Add(Me.rdbReplace)
        Me.grpMode.Controls.Add(Me.rdbAppend)
        Me.grpMode.Controls.Add(Me.rdbInsert)
        Me.grpMode.Location = New System.Drawing.Point(0, 0)
        Me.grpMode.Name = "grpMode"
        Me.grpMode.Size = New System.Drawing.Size(188, 56)
        Me.grpMode.TabIndex = 0
        Me.grpMode.TabStop = False
        Me.grpMode.Text = "モード"
        '
        'rdbTruncate
        '
        Me.rdbTruncate.AutoSize = True
        Me.rdbTruncate.Location = New System.Drawing.Point(96, 32)
        Me.rdbTruncate.Name = "rdbTruncate"
        Me.rdbTruncate.Size = New System.Drawing.Size(84, 16)
        Me.rdbTruncate.TabIndex = 3
        Me.rdbTruncate.TabStop = True
        Me.rdbTruncate.Text = "TRUNCATE"
        Me.rdbTruncate.UseVisualStyleBackColor = True
        '
        'rdbReplace
        '
        Me.rdbReplace.AutoSize = True
        Me.rdbReplace.Location = New System.Drawing.Point(8, 32)
        Me.rdbReplace.Name = "rdbReplace"
        Me.rdbReplace.Size = New System.Drawing.Size(74, 16)
        Me.rdbReplace.TabIndex = 2
        Me.rdbReplace.TabStop = True
        Me.rdbReplace.Text = "REPLACE"
        Me.rdbReplace.UseVisualStyleBackColor = True
        '
        'rdbAppend
        '
        Me.rdbAppend.AutoSize = True
        Me.rdbAppend.Location = New System.Drawing.Point(96, 16)
        Me.rdbAppend.Name = "rdbAppend"
        Me.rdbAppend.Size = New System.Drawing.Size(68, 16)
        Me.rdbAppend.TabIndex = 1
        Me.rdbAppend.TabStop = True
        Me.rdbAppend.Text = "APPEND"
        Me.rdbAppend.UseVisualStyleBackColor = True
        '
        'rdbInsert
        '
        Me.rdbInsert.AutoSize = True
        Me.rdbInsert.Location = New System.Drawing.Point(8, 15)
        Me.rdbInsert.Name = "rdbInsert"
        Me.rdbInsert.Size = New System.Drawing.Size(63, 16)
        Me.rdbInsert.TabIndex = 0
        Me.rdbInsert.TabStop = True
        Me.rdbInsert.Text = "INSERT"
        Me.rdbInsert.UseVisualStyleBackColor = True
        '
        'grpFormat
        '
        Me.grpFormat.Controls.Add(Me.Label3)
        Me.grpFormat.Controls.Add(Me.Label2)
        Me.grpFormat.Controls.Add(Me.txtFormat_Time)
        Me.grpFormat.Controls.Add(Me.txtFormat_Date)
        Me.grpFormat.Location = New System.Drawing.Point(0, 60)
        Me.grpFormat.Name = "grpFormat"
        Me.grpFormat.Size = New System.Drawing.Size(260, 60)
        Me.grpFormat.TabIndex = 1
        Me.grpFormat.TabStop = False
        Me.grpFormat.Text = "フォーマット変換"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "TIMESTAMP型"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "DATE型"
        '
        'txtFormat_Time
        '
        Me.txtFormat_Time.Location = New System.Drawing.Point(96, 36)
        Me.txtFormat_Time.Name = "txtFormat_Time"
        Me.txtFormat_Time.Size = New System.Drawing.Size(156, 19)
        Me.txtFormat_Time.TabIndex = 3
        Me.txtFormat_Time.Text = "yyyy/mm/dd hh24:mi:ss.ff(n)"
        '
        'txtFormat_Date
        '
        Me.txtFormat_Date.Location = New System.Drawing.Point(96, 12)
        Me.txtFormat_Date.Name = "txtFormat_Date"
        Me.txtFormat_Date.Size = New System.Drawing.Size(156, 19)
        Me.txtFormat_Date.TabIndex = 1
        '
        'pnlBat
        '
        Me.pnlBat.Controls.Add(Me.Label4)
        Me.pnlBat.Controls.Add(Me.grpOutput)
        Me.pnlBat.Controls.Add(Me.txtTarget)
        Me.pnlBat.Location = New System.Drawing.Point(20, 232)
        Me.pnlBat.Name = "pnlBat"
        Me.pnlBat.Size = New System.Drawing.Size(262, 112)
        Me.pnlBat.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "ロード先DB"
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.Label7)
        Me.grpOutput.Controls.Add(Me.Label6)
        Me.grpOutput.Controls.Add(Me.Label5)
        Me.grpOutput.Controls.Add(Me.txtDsc)
        Me.grpOutput.Controls.Add(Me.txtBad)
        Me.grpOutput.Controls.Add(Me.txtLog)
        Me.grpOutput.Location = New System.Drawing.Point(4, 24)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(256, 88)
        Me.grpOutput.TabIndex = 2
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "SQL*Loaderオプション"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 12)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Dscファイル"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 12)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Badファイル"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Logファイル"
        '
        'txtDsc
        '
        Me.txtDsc.DialogFilter = "All files (*.*)|*.*"
        Me.txtDsc.DialogInitDir = "C:\"
        Me.txtDsc.DropType = Syreza.TextBoxBrowser.tDrop.Folder
        Me.txtDsc.ErrorColor = System.Drawing.Color.Empty
        Me.txtDsc.FileDialogTitle = "ファイル選択"
        Me.txtDsc.FileDrop = True
        Me.txtDsc.FileDropFilter = "*"
        Me.txtDsc.FolderDialogTitle = "フォルダ選択"
        Me.txtDsc.Location = New System.Drawing.Point(72, 60)
        Me.txtDsc.Name = "txtDsc"
        Me.txtDsc.Size = New System.Drawing.Size(180, 19)
        Me.txtDsc.TabIndex = 5
        '
        'txtBad
        '
        Me.txtBad.DialogFilter = "All files (*.*)|*.*"
        Me.txtBad.DialogInitDir = "C:\"
        Me.txtBad.DropType = Syreza.TextBoxBrowser.tDrop.Folder
        Me.txtBad.ErrorColor = System.Drawing.Color.Empty
        Me.txtBad.FileDialogTitle = "ファイル選択"
        Me.txtBad.FileDrop = True
        Me.txtBad.FileDropFilter = "*"
        Me.txtBad.FolderDialogTitle = "フォルダ選択"
        Me.txtBad.Location = New System.Drawing.Point(72, 36)
        Me.txtBad.Name = "txtBad"
        Me.txtBad.Size = New System.Drawing.Size(180, 19)
        Me.txtBad.TabIndex = 3
        '
        'txtLog
        '
        Me.txtLog.DialogFilter = "All files (*.*)|*.*"
        Me.txtLog.DialogInitDir = "C:\"
        Me.txtLog.DropType = Syreza.TextBoxBrowser.tDrop.Folder
        Me.txtLog.ErrorColor = System.Drawing.Color.Empty
        Me.txtLog.FileDialogTitle = "ファイル選択"
        Me.txtLog.FileDrop = True
        Me.txtLog.FileDropFilter = "*"
        Me.txtLog.FolderDialogTitle = "フォルダ選択"
        Me.txtLog.Location = New System.Drawing.Point(72, 13)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(180, 19)
        Me.txtLog.TabIndex = 1
        '
        'txtTarget
        '
        Me.txtTarget.Location = New System.Drawing.Point(80, 0)
        Me.txtTarget.Name = "txtTarget"
        Me.txtTarget.Size = New System.Drawing.Size(172, 19)
        Me.txtTarget.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "保存先"
        '
        'txtDat
        '
        Me.txtDat.DialogFilter = "All files (*.*)|*.*"
        Me.txtDat.DialogInitDir = "C:\"
        Me.txtDat.DropType = Syreza.TextBoxBrowser.tDrop.Folder
        Me.txtDat.ErrorColor = System.Drawing.Color.Empty
        Me.txtDat.FileDialogTitle = "ファイル選択"
        Me.txtDat.FileDrop = True
        Me.txtDat.FileDropFilter = "*"
        Me.txtDat.FolderDialogTitle = "フォルダ選択"
        Me.txtDat.Location = New System.Drawing.Point(52, 12)
        Me.txtDat.Name = "txtDat"
        Me.txtDat.Size = New System.Drawing.Size(232, 19)
        Me.txtDat.TabIndex = 1
        '
        'chkBat
        '
        Me.chkBat.AutoSize = True
        Me.chkBat.Location = New System.Drawing.Point(8, 212)
        Me.chkBat.Name = "chkBat"
        Me.chkBat.Size = New System.Drawing.Size(229, 16)
        Me.chkBat.TabIndex = 5
        Me.chkBat.Text = "SQL*Loader起動バッチファイルを作成する。"
        Me.chkBat.UseVisualStyleBackColor = True
        '
        'chkDatMaker
        '
        Me.chkDatMaker.AutoSize = True
        Me.chkDatMaker.Location = New System.Drawing.Point(8, 196)
        Me.chkDatMaker.Name = "chkDatMaker"
        Me.chkDatMaker.Size = New System.Drawing.Size(196, 16)
        Me.chkDatMaker.TabIndex = 4
        Me.chkDatMaker.Text = "データファイル生成バッチを作成する。"
        Me.chkDatMaker.UseVisualStyleBackColor = True
        '
        'chkDat
        '
        Me.chkDat.AutoSize = True
        Me.chkDat.Location = New System.Drawing.Point(8, 180)
        Me.chkDat.Name = "chkDat"
        Me.chkDat.Size = New System.Drawing.Size(146, 16)
        Me.chkDat.TabIndex = 3
        Me.chkDat.Text = "データファイルを作成する。"
        Me.chkDat.UseVisualStyleBackColor = True
        '
        'chkCtl
        '
        Me.chkCtl.AutoSize = True
        Me.chkCtl.Location = New System.Drawing.Point(8, 36)
        Me.chkCtl.Name = "chkCtl"
        Me.chkCtl.Size = New System.Drawing.Size(142, 16)
        Me.chkCtl.TabIndex = 2
        Me.chkCtl.Text = "制御ファイルを作成する。"
        Me.chkCtl.UseVisualStyleBackColor = True
        '
        'grpHost
        '
        Me.grpHost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpHost.Controls.Add(Me.OracleConnect)
        Me.grpHost.Location = New System.Drawing.Point(0, 28)
        Me.grpHost.Name = "grpHost"
        Me.grpHost.Size = New System.Drawing.Size(298, 46)
        Me.grpHost.TabIndex = 1
        Me.grpHost.TabStop = False
        Me.grpHost.Text = "接続先ホスト"
        '
        'OracleConnect
        '
        Me.OracleConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OracleConnect.Location = New System.Drawing.Point(8, 16)
        Me.OracleConnect.Name = "OracleConnect"
        Me.OracleConnect.OracleDB = Nothing
        Me.OracleConnect.Size = New System.Drawing.Size(284, 24)
        Me.OracleConnect.TabIndex = 0
        '
        'bgwMake
        '
        '
        'cmsTaskTray
        '
        Me.cmsTaskTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsTaskTrayWindow, Me.ToolStripMenuItem3, Me.cmsEnd})
        Me.cmsTaskTray.Name = "cmsTaskTray"
        Me.cmsTaskTray.Size = New System.Drawing.Size(210, 76)
        '
        'cmsTaskTrayWindow
        '
        Me.cmsTaskTrayWindow.Name = "cmsTaskTrayWindow"
        Me.cmsTaskTrayWindow.Size = New System.Drawing.Size(209, 22)
        Me.cmsTaskTrayWindow.Text = "元のサイズに戻す(&R)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(206, 6)
        '
        'cmsEnd
        '
        Me.cmsEnd.Name = "cmsEnd"
        Me.cmsEnd.Size = New System.Drawing.Size(209, 22)
        Me.cmsEnd.Text = "アプリケーションを終了する(&X)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssInfo})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 416)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(588, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tssInfo
        '
        Me.tssInfo.Name = "tssInfo"
        Me.tssInfo.Size = New System.Drawing.Size(0, 17)
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 438)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pnlMake)
        Me.Controls.Add(Me.grpHost)
        Me.Controls.Add(Me.grpTable)
        Me.Controls.Add(Me.grpOption)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.grpTable.ResumeLayout(False)
        Me.pnlMake.ResumeLayout(False)
        Me.pnlMake.PerformLayout()
        Me.grpOption.ResumeLayout(False)
        Me.grpOption.PerformLayout()
        Me.pnlCtl.ResumeLayout(False)
        Me.grpMode.ResumeLayout(False)
        Me.grpMode.PerformLayout()
        Me.grpFormat.ResumeLayout(False)
        Me.grpFormat.PerformLayout()
        Me.pnlBat.ResumeLayout(False)
        Me.pnlBat.PerformLayout()
        Me.grpOutput.ResumeLayout(False)
        Me.grpOutput.PerformLayout()
        Me.grpHost.ResumeLayout(False)
        Me.cmsTaskTray.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents grpTable As System.Windows.Forms.GroupBox
    Friend WithEvents pnlMake As System.Windows.Forms.Panel
    Friend WithEvents btnMake As System.Windows.Forms.Button
    Friend WithEvents grpOption As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDat As Syreza.TextBoxBrowser
    Friend WithEvents chkOpenFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chkBat As System.Windows.Forms.CheckBox
    Friend WithEvents chkDatMaker As System.Windows.Forms.CheckBox
    Friend WithEvents chkDat As System.Windows.Forms.CheckBox
    Friend WithEvents chkCtl As System.Windows.Forms.CheckBox
    Friend WithEvents btnReverse As System.Windows.Forms.Button
    Friend WithEvents btnCanAll As System.Windows.Forms.Button
    Friend WithEvents btnSelAll As System.Windows.Forms.Button
    Friend WithEvents grpHost As System.Windows.Forms.GroupBox
    Friend WithEvents pnlBat As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDsc As Syreza.TextBoxBrowser
    Friend WithEvents txtBad As Syreza.TextBoxBrowser
    Friend WithEvents txtLog As Syreza.TextBoxBrowser
    Friend WithEvents txtTarget As System.Windows.Forms.TextBox
    Friend WithEvents pnlCtl As System.Windows.Forms.Panel
    Friend WithEvents grpMode As System.Windows.Forms.GroupBox
    Friend WithEvents rdbTruncate As System.Windows.Forms.RadioButton
    Friend WithEvents rdbReplace As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAppend As System.Windows.Forms.RadioButton
    Friend WithEvents rdbInsert As System.Windows.Forms.RadioButton
    Friend WithEvents grpFormat As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFormat_Time As System.Windows.Forms.TextBox
    Friend WithEvents txtFormat_Date As System.Windows.Forms.TextBox
    Friend WithEvents bgwMake As System.ComponentModel.BackgroundWorker
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwTable As Syreza.ListViewEx
    Friend WithEvents cmsTaskTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsTaskTrayWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OracleConnect As Syreza.OracleConnect
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tssInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCTLReader As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCount As System.Windows.Forms.Label

End Class
