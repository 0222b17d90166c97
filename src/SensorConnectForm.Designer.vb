<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SensorConnectForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SensorConnectForm))
        Me.PortNameComboBox = New System.Windows.Forms.ComboBox()
        Me.BaudRateComboBox = New System.Windows.Forms.ComboBox()
        Me.ProtocolComboBox = New System.Windows.Forms.ComboBox()
        Me.UnitAddressComboBox = New System.Windows.Forms.ComboBox()
        Me.PortNameLabel = New System.Windows.Forms.Label()
        Me.BaudRateLabel = New System.Windows.Forms.Label()
        Me.ProtocolLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ConnectSearchButton = New System.Windows.Forms.Button()
        Me.PrefixComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PostfixComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MaxRateCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'PortNameComboBox
        '
        Me.PortNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortNameComboBox.FormattingEnabled = True
        Me.PortNameComboBox.Location = New System.Drawing.Point(94, 35)
        Me.PortNameComboBox.Name = "PortNameComboBox"
        Me.PortNameComboBox.Size = New System.Drawing.Size(136, 21)
        Me.PortNameComboBox.TabIndex = 0
        '
        'BaudRateComboBox
        '
        Me.BaudRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BaudRateComboBox.FormattingEnabled = True
        Me.BaudRateComboBox.Location = New System.Drawing.Point(94, 107)
        Me.BaudRateComboBox.Name = "BaudRateComboBox"
        Me.BaudRateComboBox.Size = New System.Drawing.Size(136, 21)
        Me.BaudRateComboBox.TabIndex = 0
        '
        'ProtocolComboBox
        '
        Me.ProtocolComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProtocolComboBox.FormattingEnabled = True
        Me.ProtocolComboBox.Location = New System.Drawing.Point(94, 80)
        Me.ProtocolComboBox.Name = "ProtocolComboBox"
        Me.ProtocolComboBox.Size = New System.Drawing.Size(136, 21)
        Me.ProtocolComboBox.TabIndex = 0
        '
        'UnitAddressComboBox
        '
        Me.UnitAddressComboBox.FormattingEnabled = True
        Me.UnitAddressComboBox.Location = New System.Drawing.Point(94, 222)
        Me.UnitAddressComboBox.Name = "UnitAddressComboBox"
        Me.UnitAddressComboBox.Size = New System.Drawing.Size(136, 21)
        Me.UnitAddressComboBox.TabIndex = 0
        '
        'PortNameLabel
        '
        Me.PortNameLabel.AutoSize = True
        Me.PortNameLabel.Location = New System.Drawing.Point(59, 38)
        Me.PortNameLabel.Name = "PortNameLabel"
        Me.PortNameLabel.Size = New System.Drawing.Size(29, 13)
        Me.PortNameLabel.TabIndex = 1
        Me.PortNameLabel.Text = "Port:"
        '
        'BaudRateLabel
        '
        Me.BaudRateLabel.AutoSize = True
        Me.BaudRateLabel.Location = New System.Drawing.Point(27, 110)
        Me.BaudRateLabel.Name = "BaudRateLabel"
        Me.BaudRateLabel.Size = New System.Drawing.Size(61, 13)
        Me.BaudRateLabel.TabIndex = 1
        Me.BaudRateLabel.Text = "Baud Rate:"
        '
        'ProtocolLabel
        '
        Me.ProtocolLabel.AutoSize = True
        Me.ProtocolLabel.Location = New System.Drawing.Point(39, 83)
        Me.ProtocolLabel.Name = "ProtocolLabel"
        Me.ProtocolLabel.Size = New System.Drawing.Size(49, 13)
        Me.ProtocolLabel.TabIndex = 1
        Me.ProtocolLabel.Text = "Protocol:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 225)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Unit Address:"
        '
        'ConnectSearchButton
        '
        Me.ConnectSearchButton.Location = New System.Drawing.Point(94, 249)
        Me.ConnectSearchButton.Name = "ConnectSearchButton"
        Me.ConnectSearchButton.Size = New System.Drawing.Size(136, 23)
        Me.ConnectSearchButton.TabIndex = 2
        Me.ConnectSearchButton.Text = "Connect/Search"
        Me.ConnectSearchButton.UseVisualStyleBackColor = True
        '
        'PrefixComboBox
        '
        Me.PrefixComboBox.FormattingEnabled = True
        Me.PrefixComboBox.Location = New System.Drawing.Point(94, 134)
        Me.PrefixComboBox.Name = "PrefixComboBox"
        Me.PrefixComboBox.Size = New System.Drawing.Size(136, 21)
        Me.PrefixComboBox.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(52, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Prefix:"
        '
        'PostfixComboBox
        '
        Me.PostfixComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PostfixComboBox.FormattingEnabled = True
        Me.PostfixComboBox.Location = New System.Drawing.Point(94, 161)
        Me.PostfixComboBox.MaxLength = 4
        Me.PostfixComboBox.Name = "PostfixComboBox"
        Me.PostfixComboBox.Size = New System.Drawing.Size(136, 21)
        Me.PostfixComboBox.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(47, 164)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Postfix:"
        '
        'MaxRateCheckBox
        '
        Me.MaxRateCheckBox.AutoSize = True
        Me.MaxRateCheckBox.Location = New System.Drawing.Point(264, 109)
        Me.MaxRateCheckBox.Name = "MaxRateCheckBox"
        Me.MaxRateCheckBox.Size = New System.Drawing.Size(124, 17)
        Me.MaxRateCheckBox.TabIndex = 3
        Me.MaxRateCheckBox.Text = "Overspeed Sampling"
        Me.MaxRateCheckBox.UseVisualStyleBackColor = True
        Me.MaxRateCheckBox.Visible = False
        '
        'SensorConnectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 326)
        Me.Controls.Add(Me.MaxRateCheckBox)
        Me.Controls.Add(Me.ConnectSearchButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProtocolLabel)
        Me.Controls.Add(Me.BaudRateLabel)
        Me.Controls.Add(Me.PortNameLabel)
        Me.Controls.Add(Me.PostfixComboBox)
        Me.Controls.Add(Me.PrefixComboBox)
        Me.Controls.Add(Me.UnitAddressComboBox)
        Me.Controls.Add(Me.ProtocolComboBox)
        Me.Controls.Add(Me.BaudRateComboBox)
        Me.Controls.Add(Me.PortNameComboBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SensorConnectForm"
        Me.Text = "Select/Detect Sensors"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PortNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BaudRateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ProtocolComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UnitAddressComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PortNameLabel As System.Windows.Forms.Label
    Friend WithEvents BaudRateLabel As System.Windows.Forms.Label
    Friend WithEvents ProtocolLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ConnectSearchButton As System.Windows.Forms.Button
    Friend WithEvents PrefixComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PostfixComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MaxRateCheckBox As System.Windows.Forms.CheckBox
End Class
