<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormViewOption
    Inherits FormOption

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkInsertColumnName = New System.Windows.Forms.CheckBox
        Me.chkExcelColumnName = New System.Windows.Forms.CheckBox
        Me.chkExcelColumnCommnet = New System.Windows.Forms.CheckBox
        Me.txtInsertFileName = New System.Windows.Forms.TextBox
        Me.txtExcelFileName = New System.Windows.Forms.TextBox
        Me.txtOutputDir = New TextBoxBrowser
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(168, 169)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(248, 169)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "出力フォルダ"
        '
        'txtOutputDir
        '
        Me.txtOutputDir.DialogInitDir = "C:\"
        Me.txtOutputDir.DropType = TextBoxBrowser.tDrop.Folder
        Me.txtOutputDir.ErrorColor = System.Drawing.Color.White
        Me.txtOutputDir.FolderDialogTitle = "フォルダ選択"
        Me.txtOutputDir.Location = New System.Drawing.Point(105, 10)
        Me.txtOutputDir.Name = "txtOutputDir"
        Me.txtOutputDir.Size = New System.Drawing.Size(220, 19)
        Me.txtOutputDir.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "ファイル名(SQL)"
        '
        'txtInsertFileName
        '
        Me.txtInsertFileName.Location = New System.Drawing.Point(105, 32)
        Me.txtInsertFileName.Name = "txtInsertFileName"
        Me.txtInsertFileName.Size = New System.Drawing.Size(220, 19)
        Me.txtInsertFileName.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 12)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "ファイル名(EXCEL)"
        '
        'txtExcelFileName
        '
        Me.txtExcelFileName.Location = New System.Drawing.Point(105, 54)
        Me.txtExcelFileName.Name = "txtExcelFileName"
        Me.txtExcelFileName.Size = New System.Drawing.Size(220, 19)
        Me.txtExcelFileName.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(105, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "%T% = テーブル名 , %C% = コメント"
        '
        'chkInsertColumnName
        '
        Me.chkInsertColumnName.AutoSize = True
        Me.chkInsertColumnName.Location = New System.Drawing.Point(12, 98)
        Me.chkInsertColumnName.Name = "chkInsertColumnName"
        Me.chkInsertColumnName.Size = New System.Drawing.Size(82, 16)
        Me.chkInsertColumnName.TabIndex = 2
        Me.chkInsertColumnName.Text = "INSERT文に項目名を記述する。"
        Me.chkInsertColumnName.UseVisualStyleBackColor = True
        '
        'chkExcelColumnName
        '
        Me.chkExcelColumnName.AutoSize = True
        Me.chkExcelColumnName.Location = New System.Drawing.Point(12, 118)
        Me.chkExcelColumnName.Name = "chkExcelColumnName"
        Me.chkExcelColumnName.Size = New System.Drawing.Size(82, 16)
        Me.chkExcelColumnName.TabIndex = 3
        Me.chkExcelColumnName.Text = "Excel出力で項目名行を追加する。"
        Me.chkExcelColumnName.UseVisualStyleBackColor = True
        '
        'chkExcelColumnCommnet
        '
        Me.chkExcelColumnCommnet.AutoSize = True
        Me.chkExcelColumnCommnet.Location = New System.Drawing.Point(12, 138)
        Me.chkExcelColumnCommnet.Name = "chkExcelColumnCommnet"
        Me.chkExcelColumnCommnet.Size = New System.Drawing.Size(82, 16)
        Me.chkExcelColumnCommnet.TabIndex = 4
        Me.chkExcelColumnCommnet.Text = "Excel出力でコメント行を追加する。"
        Me.chkExcelColumnCommnet.UseVisualStyleBackColor = True
        '
        'FormViewOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(329, 197)
        Me.Controls.Add(Me.chkInsertColumnName)
        Me.Controls.Add(Me.chkExcelColumnName)
        Me.Controls.Add(Me.chkExcelColumnCommnet)
        Me.Controls.Add(Me.txtInsertFileName)
        Me.Controls.Add(Me.txtExcelFileName)
        Me.Controls.Add(Me.txtOutputDir)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Name = "FormViewOption"
        Me.Text = "frmViewOption"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.txtExcelFileName, 0)
        Me.Controls.SetChildIndex(Me.txtInsertFileName, 0)
        Me.Controls.SetChildIndex(Me.txtOutputDir, 0)
        Me.Controls.SetChildIndex(Me.chkInsertColumnName, 0)
        Me.Controls.SetChildIndex(Me.chkExcelColumnName, 0)
        Me.Controls.SetChildIndex(Me.chkExcelColumnCommnet, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkInsertColumnName As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcelColumnName As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcelColumnCommnet As System.Windows.Forms.CheckBox
    Friend WithEvents txtExcelFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtInsertFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtOutputDir As TextBoxBrowser
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
