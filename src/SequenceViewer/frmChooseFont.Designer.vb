Namespace SequenceViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseFont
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
        Me.radSmall = New System.Windows.Forms.RadioButton()
        Me.radMedium = New System.Windows.Forms.RadioButton()
        Me.radLarge = New System.Windows.Forms.RadioButton()
        Me.radExtraLarge = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'radSmall
        '
        Me.radSmall.AutoSize = True
        Me.radSmall.Location = New System.Drawing.Point(35, 41)
        Me.radSmall.Name = "radSmall"
        Me.radSmall.Size = New System.Drawing.Size(82, 17)
        Me.radSmall.TabIndex = 0
        Me.radSmall.TabStop = True
        Me.radSmall.Text = "Small (8 pts)"
        Me.radSmall.UseVisualStyleBackColor = True
        '
        'radMedium
        '
        Me.radMedium.AutoSize = True
        Me.radMedium.Location = New System.Drawing.Point(35, 73)
        Me.radMedium.Name = "radMedium"
        Me.radMedium.Size = New System.Drawing.Size(95, 17)
        Me.radMedium.TabIndex = 1
        Me.radMedium.TabStop = True
        Me.radMedium.Text = "Medium (16 pt)"
        Me.radMedium.UseVisualStyleBackColor = True
        '
        'radLarge
        '
        Me.radLarge.AutoSize = True
        Me.radLarge.Location = New System.Drawing.Point(35, 107)
        Me.radLarge.Name = "radLarge"
        Me.radLarge.Size = New System.Drawing.Size(85, 17)
        Me.radLarge.TabIndex = 2
        Me.radLarge.TabStop = True
        Me.radLarge.Text = "Large (24 pt)"
        Me.radLarge.UseVisualStyleBackColor = True
        '
        'radExtraLarge
        '
        Me.radExtraLarge.AutoSize = True
        Me.radExtraLarge.Location = New System.Drawing.Point(33, 142)
        Me.radExtraLarge.Name = "radExtraLarge"
        Me.radExtraLarge.Size = New System.Drawing.Size(112, 17)
        Me.radExtraLarge.TabIndex = 3
        Me.radExtraLarge.TabStop = True
        Me.radExtraLarge.Text = "Extra Large (32 pt)"
        Me.radExtraLarge.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(66, 190)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(79, 44)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmChooseFont
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(227, 273)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.radExtraLarge)
        Me.Controls.Add(Me.radLarge)
        Me.Controls.Add(Me.radMedium)
        Me.Controls.Add(Me.radSmall)
        Me.Name = "frmChooseFont"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select font size."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radSmall As System.Windows.Forms.RadioButton
    Friend WithEvents radMedium As System.Windows.Forms.RadioButton
    Friend WithEvents radLarge As System.Windows.Forms.RadioButton
    Friend WithEvents radExtraLarge As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
End Namespace
