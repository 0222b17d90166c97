<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AUXForm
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
        Me.RemoteAutosetButton = New System.Windows.Forms.Button
        Me.ActionAlertButton = New System.Windows.Forms.Button
        Me.PNPOffButton = New System.Windows.Forms.Button
        Me.RemoteInputButton = New System.Windows.Forms.Button
        Me.ActiveModeLabel = New System.Windows.Forms.Label
        Me.PNPOnButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'RemoteAutosetButton
        '
        Me.RemoteAutosetButton.Location = New System.Drawing.Point(12, 12)
        Me.RemoteAutosetButton.Name = "RemoteAutosetButton"
        Me.RemoteAutosetButton.Size = New System.Drawing.Size(97, 30)
        Me.RemoteAutosetButton.TabIndex = 0
        Me.RemoteAutosetButton.Text = "Remote Autoset"
        Me.RemoteAutosetButton.UseVisualStyleBackColor = True
        '
        'ActionAlertButton
        '
        Me.ActionAlertButton.Location = New System.Drawing.Point(12, 84)
        Me.ActionAlertButton.Name = "ActionAlertButton"
        Me.ActionAlertButton.Size = New System.Drawing.Size(97, 30)
        Me.ActionAlertButton.TabIndex = 0
        Me.ActionAlertButton.Text = "Action Alert"
        Me.ActionAlertButton.UseVisualStyleBackColor = True
        '
        'PNPOffButton
        '
        Me.PNPOffButton.Location = New System.Drawing.Point(12, 120)
        Me.PNPOffButton.Name = "PNPOffButton"
        Me.PNPOffButton.Size = New System.Drawing.Size(97, 30)
        Me.PNPOffButton.TabIndex = 0
        Me.PNPOffButton.Text = "Output Mode: Off"
        Me.PNPOffButton.UseVisualStyleBackColor = True
        '
        'RemoteInputButton
        '
        Me.RemoteInputButton.Location = New System.Drawing.Point(12, 48)
        Me.RemoteInputButton.Name = "RemoteInputButton"
        Me.RemoteInputButton.Size = New System.Drawing.Size(97, 30)
        Me.RemoteInputButton.TabIndex = 0
        Me.RemoteInputButton.Text = "Remote Input"
        Me.RemoteInputButton.UseVisualStyleBackColor = True
        '
        'ActiveModeLabel
        '
        Me.ActiveModeLabel.AutoSize = True
        Me.ActiveModeLabel.Location = New System.Drawing.Point(133, 21)
        Me.ActiveModeLabel.Name = "ActiveModeLabel"
        Me.ActiveModeLabel.Size = New System.Drawing.Size(149, 13)
        Me.ActiveModeLabel.TabIndex = 2
        Me.ActiveModeLabel.Text = "Active Mode: Remote Autoset"
        '
        'PNPOnButton
        '
        Me.PNPOnButton.Location = New System.Drawing.Point(12, 156)
        Me.PNPOnButton.Name = "PNPOnButton"
        Me.PNPOnButton.Size = New System.Drawing.Size(97, 30)
        Me.PNPOnButton.TabIndex = 0
        Me.PNPOnButton.Text = "Output Mode: On"
        Me.PNPOnButton.UseVisualStyleBackColor = True
        '
        'AUXForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(310, 202)
        Me.Controls.Add(Me.ActiveModeLabel)
        Me.Controls.Add(Me.RemoteInputButton)
        Me.Controls.Add(Me.PNPOnButton)
        Me.Controls.Add(Me.PNPOffButton)
        Me.Controls.Add(Me.ActionAlertButton)
        Me.Controls.Add(Me.RemoteAutosetButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AUXForm"
        Me.Text = "AUX/Remote Set Line Config"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RemoteAutosetButton As System.Windows.Forms.Button
    Friend WithEvents ActionAlertButton As System.Windows.Forms.Button
    Friend WithEvents PNPOffButton As System.Windows.Forms.Button
    Friend WithEvents RemoteInputButton As System.Windows.Forms.Button
    Friend WithEvents ActiveModeLabel As System.Windows.Forms.Label
    Friend WithEvents PNPOnButton As System.Windows.Forms.Button
End Class
