<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialog
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 
    '以下のプロシージャは Windows フォーム デザイナーで必要です。
    '修正するには Windows フォーム デザイナーを使用してください。  
    'コード エディタを使用して更新しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDialog))
        Me.btnStop = New System.Windows.Forms.Button
        Me.lblInfo = New System.Windows.Forms.Label
        Me.ProgressBar1 = New Syreza.ProgressBarEx
        Me.SuspendLayout()
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(106, 76)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(106, 28)
        Me.btnStop.TabIndex = 0
        Me.btnStop.Text = "中断(&S)"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.ForeColor = System.Drawing.Color.Black
        Me.lblInfo.Location = New System.Drawing.Point(2, 2)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(308, 40)
        Me.lblInfo.TabIndex = 18
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BaseColor = System.Drawing.SystemColors.Control
        Me.ProgressBar1.BaseForeColor = System.Drawing.Color.Blue
        Me.ProgressBar1.BaseImage = CType(resources.GetObject("ProgressBar1.BaseImage"), System.Drawing.Image)
        Me.ProgressBar1.Location = New System.Drawing.Point(4, 48)
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.RegistKey = "YOUR_REGISTRATION_KEY"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 20)
        Me.ProgressBar1.StepValue = 10
        Me.ProgressBar1.TabIndex = 19
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.ValueColor = System.Drawing.Color.Blue
        Me.ProgressBar1.ValueForeColor = System.Drawing.Color.White
        Me.ProgressBar1.ValueImage = CType(resources.GetObject("ProgressBar1.ValueImage"), System.Drawing.Image)
        '
        'frmDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 107)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnStop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "処理中"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As Syreza.ProgressBarEx
End Class
