<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SensorPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            _drop = Nothing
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
        Me._Up = New System.Windows.Forms.Button()
        Me._Dn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_Up
        '
        Me._Up.BackColor = System.Drawing.Color.Transparent
        Me._Up.Cursor = System.Windows.Forms.Cursors.Hand
        Me._Up.FlatAppearance.BorderSize = 0
        Me._Up.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Up.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me._Up.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._Up.Location = New System.Drawing.Point(28, 171)
        Me._Up.Name = "_Up"
        Me._Up.Size = New System.Drawing.Size(24, 24)
        Me._Up.TabIndex = 0
        Me._Up.UseVisualStyleBackColor = False
        '
        '_Dn
        '
        Me._Dn.BackColor = System.Drawing.Color.Transparent
        Me._Dn.Cursor = System.Windows.Forms.Cursors.Hand
        Me._Dn.FlatAppearance.BorderSize = 0
        Me._Dn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Dn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me._Dn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._Dn.Location = New System.Drawing.Point(28, 239)
        Me._Dn.Name = "_Dn"
        Me._Dn.Size = New System.Drawing.Size(24, 24)
        Me._Dn.TabIndex = 0
        Me._Dn.UseVisualStyleBackColor = False
        '
        'SensorPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._Dn)
        Me.Controls.Add(Me._Up)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "SensorPanel"
        Me.Size = New System.Drawing.Size(81, 438)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _Up As System.Windows.Forms.Button
    Friend WithEvents _Dn As System.Windows.Forms.Button

End Class
