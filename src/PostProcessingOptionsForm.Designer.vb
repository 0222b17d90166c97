<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PostProcessingOptionsForm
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
        Me.OKButton = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.LENumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.BlindNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.TENumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LEComboBox = New System.Windows.Forms.ComboBox
        Me.TEComboBox = New System.Windows.Forms.ComboBox
        Me.InvertCheckBox = New System.Windows.Forms.CheckBox
        CType(Me.LENumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BlindNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TENumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(179, 125)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(121, 23)
        Me.OKButton.TabIndex = 7
        Me.OKButton.Text = "Save && Close"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(343, 125)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(121, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'LENumericUpDown
        '
        Me.LENumericUpDown.Location = New System.Drawing.Point(16, 37)
        Me.LENumericUpDown.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.LENumericUpDown.Name = "LENumericUpDown"
        Me.LENumericUpDown.Size = New System.Drawing.Size(120, 20)
        Me.LENumericUpDown.TabIndex = 9
        '
        'BlindNumericUpDown
        '
        Me.BlindNumericUpDown.Location = New System.Drawing.Point(179, 37)
        Me.BlindNumericUpDown.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.BlindNumericUpDown.Name = "BlindNumericUpDown"
        Me.BlindNumericUpDown.Size = New System.Drawing.Size(120, 20)
        Me.BlindNumericUpDown.TabIndex = 9
        '
        'TENumericUpDown
        '
        Me.TENumericUpDown.Location = New System.Drawing.Point(344, 37)
        Me.TENumericUpDown.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.TENumericUpDown.Name = "TENumericUpDown"
        Me.TENumericUpDown.Size = New System.Drawing.Size(120, 20)
        Me.TENumericUpDown.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Leading Edge (ms)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(176, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Blind (ms)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(341, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Trailing Edge (ms)"
        '
        'LEComboBox
        '
        Me.LEComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LEComboBox.FormattingEnabled = True
        Me.LEComboBox.Items.AddRange(New Object() {"On Delay", "Debounce"})
        Me.LEComboBox.Location = New System.Drawing.Point(16, 63)
        Me.LEComboBox.Name = "LEComboBox"
        Me.LEComboBox.Size = New System.Drawing.Size(121, 21)
        Me.LEComboBox.TabIndex = 13
        '
        'TEComboBox
        '
        Me.TEComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TEComboBox.FormattingEnabled = True
        Me.TEComboBox.Items.AddRange(New Object() {"Off Delay", "Debounce"})
        Me.TEComboBox.Location = New System.Drawing.Point(344, 63)
        Me.TEComboBox.Name = "TEComboBox"
        Me.TEComboBox.Size = New System.Drawing.Size(121, 21)
        Me.TEComboBox.TabIndex = 13
        '
        'InvertCheckBox
        '
        Me.InvertCheckBox.AutoSize = True
        Me.InvertCheckBox.Location = New System.Drawing.Point(522, 40)
        Me.InvertCheckBox.Name = "InvertCheckBox"
        Me.InvertCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.InvertCheckBox.TabIndex = 14
        Me.InvertCheckBox.Text = "Invert Output"
        Me.InvertCheckBox.UseVisualStyleBackColor = True
        '
        'PostProcessingOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 163)
        Me.Controls.Add(Me.InvertCheckBox)
        Me.Controls.Add(Me.TEComboBox)
        Me.Controls.Add(Me.LEComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TENumericUpDown)
        Me.Controls.Add(Me.BlindNumericUpDown)
        Me.Controls.Add(Me.LENumericUpDown)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.OKButton)
        Me.Name = "PostProcessingOptionsForm"
        Me.Text = "Post-Processing Options"
        CType(Me.LENumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BlindNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TENumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents LENumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents BlindNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TENumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LEComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TEComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents InvertCheckBox As System.Windows.Forms.CheckBox
End Class
