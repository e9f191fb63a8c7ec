<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOracle
    Inherits FormDialog

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpHost = New System.Windows.Forms.GroupBox()
        Me.lstHost = New System.Windows.Forms.ListBox()
        Me.grpLogon = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUser = New TextBoxEx()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtPass = New System.Windows.Forms.MaskedTextBox()
        Me.cboHost = New System.Windows.Forms.ComboBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.grpHost.SuspendLayout()
        Me.grpLogon.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpHost
        '
        Me.grpHost.Controls.Add(Me.lstHost)
        Me.grpHost.Location = New System.Drawing.Point(4, 4)
        Me.grpHost.Name = "grpHost"
        Me.grpHost.Size = New System.Drawing.Size(252, 108)
        Me.grpHost.TabIndex = 0
        Me.grpHost.TabStop = False
        Me.grpHost.Text = "接続先リスト(&L)"
        '
        'lstHost
        '
        Me.lstHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstHost.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstHost.FormattingEnabled = True
        Me.lstHost.ItemHeight = 12
        Me.lstHost.Location = New System.Drawing.Point(3, 15)
        Me.lstHost.Name = "lstHost"
        Me.lstHost.Size = New System.Drawing.Size(246, 88)
        Me.lstHost.TabIndex = 0
        '
        'grpLogon
        '
        Me.grpLogon.Controls.Add(Me.Label4)
        Me.grpLogon.Controls.Add(Me.txtUser)
        Me.grpLogon.Controls.Add(Me.txtName)
        Me.grpLogon.Controls.Add(Me.txtPass)
        Me.grpLogon.Controls.Add(Me.cboHost)
        Me.grpLogon.Controls.Add(Me.btnAdd)
        Me.grpLogon.Controls.Add(Me.Label1)
        Me.grpLogon.Controls.Add(Me.Label3)
        Me.grpLogon.Controls.Add(Me.Label2)
        Me.grpLogon.Controls.Add(Me.btnDel)
        Me.grpLogon.Location = New System.Drawing.Point(4, 116)
        Me.grpLogon.Name = "grpLogon"
        Me.grpLogon.Size = New System.Drawing.Size(252, 132)
        Me.grpLogon.TabIndex = 1
        Me.grpLogon.TabStop = False
        Me.grpLogon.Text = "ログオン情報"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "名称(&N)"
        '
        'txtUser
        '
        Me.txtUser.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUser.FormatCase = TextBoxEx.FormatCases.Upper
        Me.txtUser.FormatPattern = Nothing
        Me.txtUser.FormatTAB = True
        Me.txtUser.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtUser.IsFormatPattern = False
        Me.txtUser.Location = New System.Drawing.Point(104, 40)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(144, 19)
        Me.txtUser.TabIndex = 3
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtName.Location = New System.Drawing.Point(104, 20)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(144, 19)
        Me.txtName.TabIndex = 1
        '
        'txtPass
        '
        Me.txtPass.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPass.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtPass.Location = New System.Drawing.Point(104, 60)
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Size = New System.Drawing.Size(144, 19)
        Me.txtPass.TabIndex = 5
        '
        'cboHost
        '
        Me.cboHost.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboHost.FormattingEnabled = True
        Me.cboHost.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboHost.Location = New System.Drawing.Point(104, 80)
        Me.cboHost.Name = "cboHost"
        Me.cboHost.Size = New System.Drawing.Size(144, 20)
        Me.cboHost.TabIndex = 7
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(108, 104)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(67, 23)
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.Text = "追加(&A)"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "ユーザID(&U)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "ホスト文字列(&H)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "パスワード(&P)"
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(180, 104)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(67, 23)
        Me.btnDel.TabIndex = 9
        Me.btnDel.Text = "削除(&D)"
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(184, 252)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(112, 252)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(67, 23)
        Me.btnConnect.TabIndex = 2
        Me.btnConnect.Text = "接続"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'FormOracle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(260, 280)
        Me.Controls.Add(Me.grpLogon)
        Me.Controls.Add(Me.grpHost)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnConnect)
        Me.Name = "FormOracle"
        Me.Text = "Form1"
        Me.grpHost.ResumeLayout(False)
        Me.grpLogon.ResumeLayout(False)
        Me.grpLogon.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpHost As System.Windows.Forms.GroupBox
    Friend WithEvents lstHost As System.Windows.Forms.ListBox
    Friend WithEvents grpLogon As System.Windows.Forms.GroupBox
    Friend WithEvents cboHost As System.Windows.Forms.ComboBox
    Friend WithEvents txtPass As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtUser As TextBoxEx
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox

End Class
