<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OracleConnect
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtOracle = New System.Windows.Forms.TextBox
        Me.btnConnect = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtOracle
        '
        Me.txtOracle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOracle.Location = New System.Drawing.Point(0, 4)
        Me.txtOracle.Name = "txtOracle"
        Me.txtOracle.ReadOnly = True
        Me.txtOracle.Size = New System.Drawing.Size(140, 19)
        Me.txtOracle.TabIndex = 0
        Me.txtOracle.TabStop = False
        '
        'btnConnect
        '
        Me.btnConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConnect.Location = New System.Drawing.Point(144, 2)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(44, 23)
        Me.btnConnect.TabIndex = 1
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'OracleConnect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.txtOracle)
        Me.Name = "OracleConnect"
        Me.Size = New System.Drawing.Size(190, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtOracle As System.Windows.Forms.TextBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button

End Class
