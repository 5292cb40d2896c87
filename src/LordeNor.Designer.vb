<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LordeNor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.chkFlushDNS = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(300, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Backup and Restore Hosts File"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chkFlushDNS
        '
        Me.chkFlushDNS.AutoSize = True
        Me.chkFlushDNS.Location = New System.Drawing.Point(12, 45)
        Me.chkFlushDNS.Name = "chkFlushDNS"
        Me.chkFlushDNS.Size = New System.Drawing.Size(230, 17)
        Me.chkFlushDNS.TabIndex = 1
        Me.chkFlushDNS.Text = "Flush DNS after restoring the hosts file"
        Me.chkFlushDNS.UseVisualStyleBackColor = True
        '
        'LordeNor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 74)
        Me.Controls.Add(Me.chkFlushDNS)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "LordeNor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LordeNor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkFlushDNS As System.Windows.Forms.CheckBox
End Class
