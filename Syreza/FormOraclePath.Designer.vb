<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormOraclePath
    Inherits FormOption

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナが必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSqlLoader = New Syreza.TextBoxBrowser
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSqlPlusW = New Syreza.TextBoxBrowser
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtTnsNames = New Syreza.TextBoxBrowser
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtSqlPlus = New Syreza.TextBoxBrowser
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(263, 102)
        Me.btnOK.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(343, 102)
        Me.btnCancel.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Oracle SQL*Loader"
        '
        'txtSqlLoader
        '
        Me.txtSqlLoader.DialogFilter = "All files (*.*)|*.*"
        Me.txtSqlLoader.DialogInitDir = "C:\"
        Me.txtSqlLoader.DropType = Syreza.TextBoxBrowser.tDrop.File
        Me.txtSqlLoader.ErrorColor = System.Drawing.Color.White
        Me.txtSqlLoader.FileDialogTitle = "ファイル選択"
        Me.txtSqlLoader.FileDrop = True
        Me.txtSqlLoader.FileDropFilter = "*"
        Me.txtSqlLoader.FolderDialogTitle = "フォルダ選択"
        Me.txtSqlLoader.Location = New System.Drawing.Point(128, 76)
        Me.txtSqlLoader.Name = "txtSqlLoader"
        Me.txtSqlLoader.Size = New System.Drawing.Size(292, 19)
        Me.txtSqlLoader.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Oracle SQL*Plus"
        '
        'txtSqlPlusW
        '
        Me.txtSqlPlusW.DialogFilter = "All files (*.*)|*.*"
        Me.txtSqlPlusW.DialogInitDir = "C:\"
        Me.txtSqlPlusW.DropType = Syreza.TextBoxBrowser.tDrop.File
        Me.txtSqlPlusW.ErrorColor = System.Drawing.Color.White
        Me.txtSqlPlusW.FileDialogTitle = "ファイル選択"
        Me.txtSqlPlusW.FileDrop = True
        Me.txtSqlPlusW.FileDropFilter = "*"
        Me.txtSqlPlusW.FolderDialogTitle = "フォルダ選択"
        Me.txtSqlPlusW.Location = New System.Drawing.Point(128, 28)
        Me.txtSqlPlusW.Name = "txtSqlPlusW"
        Me.txtSqlPlusW.Size = New System.Drawing.Size(292, 19)
        Me.txtSqlPlusW.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "TnsNames.ora"
        '
        'txtTnsNames
        '
        Me.txtTnsNames.DialogFilter = "All files (*.*)|*.*"
        Me.txtTnsNames.DialogInitDir = "C:\"
        Me.txtTnsNames.DropType = Syreza.TextBoxBrowser.tDrop.File
        Me.txtTnsNames.ErrorColor = System.Drawing.Color.White
        Me.txtTnsNames.FileDialogTitle = "ファイル選択"
        Me.txtTnsNames.FileDrop = True
        Me.txtTnsNames.FileDropFilter = "*"
        Me.txtTnsNames.FolderDialogTitle = "フォルダ選択"
        Me.txtTnsNames.Location = New System.Drawing.Point(128, 4)
        Me.txtTnsNames.Name = "txtTnsNames"
        Me.txtTnsNames.Size = New System.Drawing.Size(292, 19)
        Me.txtTnsNames.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(122, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Oracle SQL*Plus(DOS)"
        '
        'txtSqlPlus
        '
        Me.txtSqlPlus.DialogFilter = "All files (*.*)|*.*"
        Me.txtSqlPlus.DialogInitDir = "C:\"
        Me.txtSqlPlus.DropType = Syreza.TextBoxBrowser.tDrop.File
        Me.txtSqlPlus.ErrorColor = System.Drawing.Color.White
        Me.txtSqlPlus.FileDialogTitle = "ファイル選択"
        Me.txtSqlPlus.FileDrop = True
        Me.txtSqlPlus.FileDropFilter = "*"
        Me.txtSqlPlus.FolderDialogTitle = "フォルダ選択"
        Me.txtSqlPlus.Location = New System.Drawing.Point(128, 52)
        Me.txtSqlPlus.Name = "txtSqlPlus"
        Me.txtSqlPlus.Size = New System.Drawing.Size(292, 19)
        Me.txtSqlPlus.TabIndex = 9
        '
        'FormOraclePath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(425, 130)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSqlPlus)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSqlLoader)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSqlPlusW)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTnsNames)
        Me.Name = "FormOraclePath"
        Me.Text = "Oracle情報"
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.txtTnsNames, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.txtSqlPlusW, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.txtSqlLoader, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.txtSqlPlus, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSqlLoader As Syreza.TextBoxBrowser
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSqlPlusW As Syreza.TextBoxBrowser
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTnsNames As Syreza.TextBoxBrowser
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSqlPlus As Syreza.TextBoxBrowser
End Class
