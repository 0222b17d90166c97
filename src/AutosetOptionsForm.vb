Public Class AutosetOptionsForm
    Dim ss As SensorSettings.Autoset

    ''' <summary>
    ''' Displays a dialog box with the given AUTOSET options for editing. The change handlers
    ''' write straight into options, and the caller reads DialogResult afterwards.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal options As SensorSettings.Autoset)
        ' Set first, so the change handlers fired while loading write the loaded values back.
        ss = options
        ' Value throws for a set point above 100.
        SetPointUpDown.Value = options.SetPointPercentage
        HysteresisUpDown.Value = options.HysteresisMultiplier
        MyBase.ShowDialog()
    End Sub

    Private Sub SetPointUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetPointUpDown.ValueChanged
        If ss IsNot Nothing Then
            ss.SetPointPercentage = CUShort(SetPointUpDown.Value)
        End If
    End Sub

    Private Sub HysteresisUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HysteresisUpDown.ValueChanged
        If ss IsNot Nothing Then
            ss.HysteresisMultiplier = CUShort(HysteresisUpDown.Value)
        End If
    End Sub
End Class
