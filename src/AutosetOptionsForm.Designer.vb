<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutosetOptionsForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SetPointUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HysteresisUpDown = New System.Windows.Forms.NumericUpDown()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelDialogButton = New System.Windows.Forms.Button()
        CType(Me.SetPointUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HysteresisUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Set Point (%):"
        '
        'SetPointUpDown
        '
        Me.SetPointUpDown.Location = New System.Drawing.Point(162, 26)
        Me.SetPointUpDown.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.SetPointUpDown.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.SetPointUpDown.Name = "SetPointUpDown"
        Me.SetPointUpDown.Size = New System.Drawing.Size(120, 20)
        Me.SetPointUpDown.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Hysteresis Multiplier:"
        '
        'HysteresisUpDown
        '
        Me.HysteresisUpDown.Location = New System.Drawing.Point(162, 60)
        Me.HysteresisUpDown.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.HysteresisUpDown.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.HysteresisUpDown.Name = "HysteresisUpDown"
        Me.HysteresisUpDown.Size = New System.Drawing.Size(120, 20)
        Me.HysteresisUpDown.TabIndex = 3
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(15, 110)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(121, 23)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "Save && Close"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelDialogButton
        '
        Me.CancelDialogButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelDialogButton.Location = New System.Drawing.Point(161, 110)
        Me.CancelDialogButton.Name = "CancelDialogButton"
        Me.CancelDialogButton.Size = New System.Drawing.Size(121, 23)
        Me.CancelDialogButton.TabIndex = 5
        Me.CancelDialogButton.Text = "Cancel"
        Me.CancelDialogButton.UseVisualStyleBackColor = True
        '
        'AutosetOptionsForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelDialogButton
        Me.ClientSize = New System.Drawing.Size(303, 150)
        Me.Controls.Add(Me.CancelDialogButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.HysteresisUpDown)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SetPointUpDown)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutosetOptionsForm"
        Me.Text = "AUTOSET Options"
        CType(Me.SetPointUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HysteresisUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SetPointUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HysteresisUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelDialogButton As System.Windows.Forms.Button
End Class
