<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressBarEx
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblBase = New System.Windows.Forms.Label()
        Me.picValue = New System.Windows.Forms.PictureBox()
        Me.picBase = New System.Windows.Forms.PictureBox()
        CType(Me.picValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblValue
        '
        Me.lblValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblValue.Location = New System.Drawing.Point(0, 0)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(100, 20)
        Me.lblValue.TabIndex = 9
        Me.lblValue.Text = "100"
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBase
        '
        Me.lblBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBase.BackColor = System.Drawing.SystemColors.Control
        Me.lblBase.Location = New System.Drawing.Point(0, 0)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.Size = New System.Drawing.Size(100, 20)
        Me.lblBase.TabIndex = 6
        Me.lblBase.Text = "100"
        Me.lblBase.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picValue
        '
        Me.picValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picValue.BackColor = System.Drawing.Color.Blue
        Me.picValue.Location = New System.Drawing.Point(0, 0)
        Me.picValue.Name = "picValue"
        Me.picValue.Size = New System.Drawing.Size(36, 20)
        Me.picValue.TabIndex = 7
        Me.picValue.TabStop = False
        '
        'picBase
        '
        Me.picBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBase.Location = New System.Drawing.Point(0, 0)
        Me.picBase.Name = "picBase"
        Me.picBase.Size = New System.Drawing.Size(100, 20)
        Me.picBase.TabIndex = 8
        Me.picBase.TabStop = False
        '
        'ProgressBarEx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.picValue)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.picBase)
        Me.Controls.Add(Me.lblBase)
        Me.Name = "ProgressBarEx"
        Me.Size = New System.Drawing.Size(100, 20)
        CType(Me.picValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblBase As System.Windows.Forms.Label
    Friend WithEvents picValue As System.Windows.Forms.PictureBox
    Friend WithEvents picBase As System.Windows.Forms.PictureBox

End Class
