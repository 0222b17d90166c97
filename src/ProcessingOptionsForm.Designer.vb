<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessingOptionsForm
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
        Me.ResponseTimeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ACTCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DORadioButton = New System.Windows.Forms.RadioButton()
        Me.LORadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResponseTimeComboBox
        '
        Me.ResponseTimeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResponseTimeComboBox.FormattingEnabled = True
        Me.ResponseTimeComboBox.Location = New System.Drawing.Point(57, 44)
        Me.ResponseTimeComboBox.Name = "ResponseTimeComboBox"
        Me.ResponseTimeComboBox.Size = New System.Drawing.Size(225, 21)
        Me.ResponseTimeComboBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Response Time:"
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(15, 227)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(121, 23)
        Me.OKButton.TabIndex = 7
        Me.OKButton.Text = "Save && Close"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(161, 227)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(121, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ACTCheckBox
        '
        Me.ACTCheckBox.AutoSize = True
        Me.ACTCheckBox.Location = New System.Drawing.Point(57, 179)
        Me.ACTCheckBox.Name = "ACTCheckBox"
        Me.ACTCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.ACTCheckBox.TabIndex = 9
        Me.ACTCheckBox.Text = "ACT - Automatic Contract Tracking"
        Me.ACTCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DORadioButton)
        Me.GroupBox1.Controls.Add(Me.LORadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(34, 82)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 71)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Detect Mode"
        '
        'DORadioButton
        '
        Me.DORadioButton.AutoSize = True
        Me.DORadioButton.Location = New System.Drawing.Point(6, 42)
        Me.DORadioButton.Name = "DORadioButton"
        Me.DORadioButton.Size = New System.Drawing.Size(65, 17)
        Me.DORadioButton.TabIndex = 1
        Me.DORadioButton.TabStop = True
        Me.DORadioButton.Text = "Dark On"
        Me.DORadioButton.UseVisualStyleBackColor = True
        '
        'LORadioButton
        '
        Me.LORadioButton.AutoSize = True
        Me.LORadioButton.Location = New System.Drawing.Point(6, 19)
        Me.LORadioButton.Name = "LORadioButton"
        Me.LORadioButton.Size = New System.Drawing.Size(65, 17)
        Me.LORadioButton.TabIndex = 0
        Me.LORadioButton.TabStop = True
        Me.LORadioButton.Text = "Light On"
        Me.LORadioButton.UseVisualStyleBackColor = True
        '
        'ProcessingOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 267)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ACTCheckBox)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ResponseTimeComboBox)
        Me.Name = "ProcessingOptionsForm"
        Me.Text = "Processing Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ResponseTimeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ACTCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DORadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LORadioButton As System.Windows.Forms.RadioButton
End Class
