<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SensorConfigPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.LockButton = New System.Windows.Forms.Button
        Me.MemoryButton = New System.Windows.Forms.Button
        Me.ProcessingButton = New System.Windows.Forms.Button
        Me.CommunicationsButton = New System.Windows.Forms.Button
        Me.AutosetButton = New System.Windows.Forms.Button
        Me.AutosetOptionsButton = New System.Windows.Forms.Button
        Me.SignalLabel = New System.Windows.Forms.Label
        Me.SetpointLabel = New System.Windows.Forms.Label
        Me.LOLSButton = New System.Windows.Forms.Button
        Me.LODSButton = New System.Windows.Forms.Button
        Me.DOLSButton = New System.Windows.Forms.Button
        Me.DODSButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.PostProcessingButton = New System.Windows.Forms.Button
        Me.AUXModeButton = New System.Windows.Forms.Button
        Me.ModelLabel = New System.Windows.Forms.Label
        Me.FirmLabel = New System.Windows.Forms.Label
        Me.SNLabel = New System.Windows.Forms.Label
        Me.PctLabel = New System.Windows.Forms.Label
        Me.Out1Label = New System.Windows.Forms.Label
        Me.Out2Label = New System.Windows.Forms.Label
        Me.AUXLabel = New System.Windows.Forms.Label
        Me.IdentifyButton = New System.Windows.Forms.Button
        Me.DetectLabel = New System.Windows.Forms.Label
        Me.MemLabel = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.TheSensorPanel = New AlraZo.SensorPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LockButton
        '
        Me.LockButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LockButton.Location = New System.Drawing.Point(247, 74)
        Me.LockButton.Name = "LockButton"
        Me.LockButton.Size = New System.Drawing.Size(139, 30)
        Me.LockButton.TabIndex = 1
        Me.LockButton.Text = "Button Lockout"
        Me.LockButton.UseVisualStyleBackColor = False
        '
        'MemoryButton
        '
        Me.MemoryButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MemoryButton.Location = New System.Drawing.Point(247, 148)
        Me.MemoryButton.Name = "MemoryButton"
        Me.MemoryButton.Size = New System.Drawing.Size(139, 30)
        Me.MemoryButton.TabIndex = 2
        Me.MemoryButton.Text = "Memory..."
        Me.MemoryButton.UseVisualStyleBackColor = False
        '
        'ProcessingButton
        '
        Me.ProcessingButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ProcessingButton.Location = New System.Drawing.Point(247, 359)
        Me.ProcessingButton.Name = "ProcessingButton"
        Me.ProcessingButton.Size = New System.Drawing.Size(139, 30)
        Me.ProcessingButton.TabIndex = 4
        Me.ProcessingButton.Text = "Processing..."
        Me.ProcessingButton.UseVisualStyleBackColor = False
        '
        'CommunicationsButton
        '
        Me.CommunicationsButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CommunicationsButton.Location = New System.Drawing.Point(247, 395)
        Me.CommunicationsButton.Name = "CommunicationsButton"
        Me.CommunicationsButton.Size = New System.Drawing.Size(139, 30)
        Me.CommunicationsButton.TabIndex = 5
        Me.CommunicationsButton.Text = "Communications..."
        Me.CommunicationsButton.UseVisualStyleBackColor = False
        '
        'AutosetButton
        '
        Me.AutosetButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AutosetButton.Location = New System.Drawing.Point(0, 21)
        Me.AutosetButton.Name = "AutosetButton"
        Me.AutosetButton.Size = New System.Drawing.Size(139, 30)
        Me.AutosetButton.TabIndex = 7
        Me.AutosetButton.Text = "AUTOSET"
        Me.AutosetButton.UseVisualStyleBackColor = False
        '
        'AutosetOptionsButton
        '
        Me.AutosetOptionsButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AutosetOptionsButton.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutosetOptionsButton.Location = New System.Drawing.Point(0, 57)
        Me.AutosetOptionsButton.Name = "AutosetOptionsButton"
        Me.AutosetOptionsButton.Size = New System.Drawing.Size(139, 22)
        Me.AutosetOptionsButton.TabIndex = 8
        Me.AutosetOptionsButton.Text = "AUTOSET Options..."
        Me.AutosetOptionsButton.UseVisualStyleBackColor = False
        '
        'SignalLabel
        '
        Me.SignalLabel.BackColor = System.Drawing.Color.Transparent
        Me.SignalLabel.Font = New System.Drawing.Font("LiquidCrystal", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SignalLabel.ForeColor = System.Drawing.Color.Maroon
        Me.SignalLabel.Location = New System.Drawing.Point(0, 138)
        Me.SignalLabel.Name = "SignalLabel"
        Me.SignalLabel.Size = New System.Drawing.Size(62, 20)
        Me.SignalLabel.TabIndex = 10
        Me.SignalLabel.Text = "0000"
        Me.SignalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SetpointLabel
        '
        Me.SetpointLabel.BackColor = System.Drawing.Color.Transparent
        Me.SetpointLabel.Font = New System.Drawing.Font("LiquidCrystal", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetpointLabel.ForeColor = System.Drawing.Color.DarkGreen
        Me.SetpointLabel.Location = New System.Drawing.Point(68, 138)
        Me.SetpointLabel.Name = "SetpointLabel"
        Me.SetpointLabel.Size = New System.Drawing.Size(62, 20)
        Me.SetpointLabel.TabIndex = 11
        Me.SetpointLabel.Text = "0000"
        Me.SetpointLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LOLSButton
        '
        Me.LOLSButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LOLSButton.Location = New System.Drawing.Point(0, 190)
        Me.LOLSButton.Name = "LOLSButton"
        Me.LOLSButton.Size = New System.Drawing.Size(139, 30)
        Me.LOLSButton.TabIndex = 9
        Me.LOLSButton.Text = "Light On / Light State"
        Me.LOLSButton.UseVisualStyleBackColor = False
        '
        'LODSButton
        '
        Me.LODSButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LODSButton.Location = New System.Drawing.Point(0, 226)
        Me.LODSButton.Name = "LODSButton"
        Me.LODSButton.Size = New System.Drawing.Size(139, 30)
        Me.LODSButton.TabIndex = 9
        Me.LODSButton.Text = "Light On / Dark State"
        Me.LODSButton.UseVisualStyleBackColor = False
        '
        'DOLSButton
        '
        Me.DOLSButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DOLSButton.Location = New System.Drawing.Point(0, 282)
        Me.DOLSButton.Name = "DOLSButton"
        Me.DOLSButton.Size = New System.Drawing.Size(139, 30)
        Me.DOLSButton.TabIndex = 9
        Me.DOLSButton.Text = "Dark On / Light State"
        Me.DOLSButton.UseVisualStyleBackColor = False
        '
        'DODSButton
        '
        Me.DODSButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DODSButton.Location = New System.Drawing.Point(0, 318)
        Me.DODSButton.Name = "DODSButton"
        Me.DODSButton.Size = New System.Drawing.Size(139, 30)
        Me.DODSButton.TabIndex = 9
        Me.DODSButton.Text = "Dark On / Dark State"
        Me.DODSButton.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 258)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 21)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Quickset"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PostProcessingButton
        '
        Me.PostProcessingButton.AccessibleRole = System.Windows.Forms.AccessibleRole.Clock
        Me.PostProcessingButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PostProcessingButton.Location = New System.Drawing.Point(247, 459)
        Me.PostProcessingButton.Name = "PostProcessingButton"
        Me.PostProcessingButton.Size = New System.Drawing.Size(139, 30)
        Me.PostProcessingButton.TabIndex = 13
        Me.PostProcessingButton.Text = "Post-Processing..."
        Me.PostProcessingButton.UseVisualStyleBackColor = False
        '
        'AUXModeButton
        '
        Me.AUXModeButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AUXModeButton.Location = New System.Drawing.Point(0, 459)
        Me.AUXModeButton.Name = "AUXModeButton"
        Me.AUXModeButton.Size = New System.Drawing.Size(139, 30)
        Me.AUXModeButton.TabIndex = 15
        Me.AUXModeButton.Text = "AUX Mode..."
        Me.AUXModeButton.UseVisualStyleBackColor = False
        '
        'ModelLabel
        '
        Me.ModelLabel.Location = New System.Drawing.Point(11, 0)
        Me.ModelLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.ModelLabel.Name = "ModelLabel"
        Me.ModelLabel.Size = New System.Drawing.Size(121, 18)
        Me.ModelLabel.TabIndex = 16
        Me.ModelLabel.Text = "Model: XPC4W"
        Me.ModelLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FirmLabel
        '
        Me.FirmLabel.Location = New System.Drawing.Point(132, 0)
        Me.FirmLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.FirmLabel.Name = "FirmLabel"
        Me.FirmLabel.Size = New System.Drawing.Size(121, 18)
        Me.FirmLabel.TabIndex = 16
        Me.FirmLabel.Text = "Firm: 00.00.00"
        Me.FirmLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SNLabel
        '
        Me.SNLabel.Location = New System.Drawing.Point(253, 0)
        Me.SNLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.SNLabel.Name = "SNLabel"
        Me.SNLabel.Size = New System.Drawing.Size(121, 18)
        Me.SNLabel.TabIndex = 16
        Me.SNLabel.Text = "SN: 0000000"
        Me.SNLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PctLabel
        '
        Me.PctLabel.BackColor = System.Drawing.Color.Transparent
        Me.PctLabel.ForeColor = System.Drawing.Color.Black
        Me.PctLabel.Location = New System.Drawing.Point(-3, 158)
        Me.PctLabel.Name = "PctLabel"
        Me.PctLabel.Size = New System.Drawing.Size(49, 20)
        Me.PctLabel.TabIndex = 10
        Me.PctLabel.Text = "+0%"
        Me.PctLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Out1Label
        '
        Me.Out1Label.Location = New System.Drawing.Point(253, 492)
        Me.Out1Label.Name = "Out1Label"
        Me.Out1Label.Size = New System.Drawing.Size(35, 15)
        Me.Out1Label.TabIndex = 17
        Me.Out1Label.Text = "NPN"
        Me.Out1Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Out2Label
        '
        Me.Out2Label.Location = New System.Drawing.Point(310, 492)
        Me.Out2Label.Name = "Out2Label"
        Me.Out2Label.Size = New System.Drawing.Size(35, 15)
        Me.Out2Label.TabIndex = 17
        Me.Out2Label.Text = "PNP"
        Me.Out2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AUXLabel
        '
        Me.AUXLabel.Location = New System.Drawing.Point(27, 492)
        Me.AUXLabel.Name = "AUXLabel"
        Me.AUXLabel.Size = New System.Drawing.Size(35, 15)
        Me.AUXLabel.TabIndex = 17
        Me.AUXLabel.Text = "AUX"
        Me.AUXLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IdentifyButton
        '
        Me.IdentifyButton.Location = New System.Drawing.Point(275, 21)
        Me.IdentifyButton.Name = "IdentifyButton"
        Me.IdentifyButton.Size = New System.Drawing.Size(79, 22)
        Me.IdentifyButton.TabIndex = 19
        Me.IdentifyButton.Text = "Locate"
        Me.IdentifyButton.UseVisualStyleBackColor = True
        Me.IdentifyButton.Visible = False
        '
        'DetectLabel
        '
        Me.DetectLabel.Location = New System.Drawing.Point(272, 441)
        Me.DetectLabel.Name = "DetectLabel"
        Me.DetectLabel.Size = New System.Drawing.Size(46, 15)
        Me.DetectLabel.TabIndex = 20
        Me.DetectLabel.Text = "Detect"
        Me.DetectLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MemLabel
        '
        Me.MemLabel.BackColor = System.Drawing.Color.Transparent
        Me.MemLabel.ForeColor = System.Drawing.Color.Black
        Me.MemLabel.Location = New System.Drawing.Point(286, 181)
        Me.MemLabel.Name = "MemLabel"
        Me.MemLabel.Size = New System.Drawing.Size(100, 15)
        Me.MemLabel.TabIndex = 10
        Me.MemLabel.Text = "MEM 1"
        Me.MemLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(0, 395)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(139, 30)
        Me.Button1.TabIndex = 15
        Me.Button1.Text = "Misc Options..."
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'TheSensorPanel
        '
        Me.TheSensorPanel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TheSensorPanel.Location = New System.Drawing.Point(142, 18)
        Me.TheSensorPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.TheSensorPanel.Name = "TheSensorPanel"
        Me.TheSensorPanel.NetworkDrop = Nothing
        Me.TheSensorPanel.Size = New System.Drawing.Size(102, 492)
        Me.TheSensorPanel.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 123)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Signal"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(67, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Threshold"
        '
        'SensorConfigPanel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DetectLabel)
        Me.Controls.Add(Me.IdentifyButton)
        Me.Controls.Add(Me.AUXLabel)
        Me.Controls.Add(Me.Out2Label)
        Me.Controls.Add(Me.Out1Label)
        Me.Controls.Add(Me.SNLabel)
        Me.Controls.Add(Me.FirmLabel)
        Me.Controls.Add(Me.ModelLabel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.AUXModeButton)
        Me.Controls.Add(Me.PostProcessingButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SetpointLabel)
        Me.Controls.Add(Me.MemLabel)
        Me.Controls.Add(Me.PctLabel)
        Me.Controls.Add(Me.SignalLabel)
        Me.Controls.Add(Me.DODSButton)
        Me.Controls.Add(Me.DOLSButton)
        Me.Controls.Add(Me.LODSButton)
        Me.Controls.Add(Me.LOLSButton)
        Me.Controls.Add(Me.AutosetOptionsButton)
        Me.Controls.Add(Me.AutosetButton)
        Me.Controls.Add(Me.CommunicationsButton)
        Me.Controls.Add(Me.ProcessingButton)
        Me.Controls.Add(Me.MemoryButton)
        Me.Controls.Add(Me.LockButton)
        Me.Controls.Add(Me.TheSensorPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Name = "SensorConfigPanel"
        Me.Size = New System.Drawing.Size(386, 510)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TheSensorPanel As AlraZo.SensorPanel
    Friend WithEvents LockButton As System.Windows.Forms.Button
    Friend WithEvents MemoryButton As System.Windows.Forms.Button
    Friend WithEvents ProcessingButton As System.Windows.Forms.Button
    Friend WithEvents CommunicationsButton As System.Windows.Forms.Button
    Friend WithEvents AutosetButton As System.Windows.Forms.Button
    Friend WithEvents AutosetOptionsButton As System.Windows.Forms.Button
    Friend WithEvents SignalLabel As System.Windows.Forms.Label
    Friend WithEvents SetpointLabel As System.Windows.Forms.Label
    Friend WithEvents LOLSButton As System.Windows.Forms.Button
    Friend WithEvents LODSButton As System.Windows.Forms.Button
    Friend WithEvents DOLSButton As System.Windows.Forms.Button
    Friend WithEvents DODSButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PostProcessingButton As System.Windows.Forms.Button
    Friend WithEvents AUXModeButton As System.Windows.Forms.Button
    Friend WithEvents ModelLabel As System.Windows.Forms.Label
    Friend WithEvents FirmLabel As System.Windows.Forms.Label
    Friend WithEvents SNLabel As System.Windows.Forms.Label
    Friend WithEvents PctLabel As System.Windows.Forms.Label
    Friend WithEvents Out1Label As System.Windows.Forms.Label
    Friend WithEvents Out2Label As System.Windows.Forms.Label
    Friend WithEvents AUXLabel As System.Windows.Forms.Label
    Friend WithEvents IdentifyButton As System.Windows.Forms.Button
    Friend WithEvents DetectLabel As System.Windows.Forms.Label
    Friend WithEvents MemLabel As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
