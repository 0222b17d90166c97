''' <summary>
''' Edits a SensorSettings.PostProcessing object held in ss. The ShowDialog overload stores the
''' passed object, loads its three timers, conditioning option and output mode into the controls,
''' then shows the form modally. Each control's change handler writes its new value straight back
''' into ss. The two edge combo boxes together encode one of four conditioning options, where index
''' 1 on a box means debounce on that edge.
''' </summary>
Public Class PostProcessingOptionsForm
    Dim ss As SensorSettings.PostProcessing
    Public Overloads Sub ShowDialog(ByVal options As SensorSettings.PostProcessing)
        ' ss must be assigned before any control is set, because setting a control raises its
        ' change handler, which writes into ss.
        ss = options
        ' NumericUpDown.Value throws ArgumentOutOfRangeException if the stored timer lies outside
        ' the control's Minimum to Maximum range.
        LENumericUpDown.Value = ss.LeadingEdgeTimer
        BlindNumericUpDown.Value = ss.BlindTimer
        TENumericUpDown.Value = ss.TrailingEdgeTimer
        ' A value matching none of the four cases leaves both combo boxes on their previous
        ' selection.
        Select Case ss.ConditioningOptions
            Case SensorSettings.PostProcessing.ConditioningOptionsEnum.DefaultEdgeDelays
                LEComboBox.SelectedIndex = 0
                TEComboBox.SelectedIndex = 0
            Case SensorSettings.PostProcessing.ConditioningOptionsEnum.LeadingEdgeDebounce
                LEComboBox.SelectedIndex = 1
                TEComboBox.SelectedIndex = 0
            Case SensorSettings.PostProcessing.ConditioningOptionsEnum.TrailingEdgeDebounce
                LEComboBox.SelectedIndex = 0
                TEComboBox.SelectedIndex = 1
            Case SensorSettings.PostProcessing.ConditioningOptionsEnum.BothEdgeDebounce
                LEComboBox.SelectedIndex = 1
                TEComboBox.SelectedIndex = 1
        End Select
        InvertCheckBox.Checked = ss.OutputMode = SensorSettings.PostProcessing.OutputModes.Inverted
        MyBase.ShowDialog()
    End Sub

    ''' <summary>
    ''' Both boxes share this handler, so either change re-derives the option from both indexes,
    ''' e.g. LE at 1 and TE at 0 gives LeadingEdgeDebounce.
    ''' </summary>
    Private Sub LETEComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEComboBox.SelectedIndexChanged, TEComboBox.SelectedIndexChanged
        If LEComboBox.SelectedIndex = 0 Then
            If TEComboBox.SelectedIndex = 0 Then
                ss.ConditioningOptions = SensorSettings.PostProcessing.ConditioningOptionsEnum.DefaultEdgeDelays
            Else
                ss.ConditioningOptions = SensorSettings.PostProcessing.ConditioningOptionsEnum.TrailingEdgeDebounce
            End If
        Else
            If TEComboBox.SelectedIndex = 0 Then
                ss.ConditioningOptions = SensorSettings.PostProcessing.ConditioningOptionsEnum.LeadingEdgeDebounce
            Else
                ss.ConditioningOptions = SensorSettings.PostProcessing.ConditioningOptionsEnum.BothEdgeDebounce
            End If
        End If
    End Sub

    Private Sub InvertCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InvertCheckBox.CheckedChanged
        If InvertCheckBox.Checked Then
            ss.OutputMode = SensorSettings.PostProcessing.OutputModes.Inverted
        Else
            ss.OutputMode = SensorSettings.PostProcessing.OutputModes.Normal
        End If
    End Sub

    Private Sub LENumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LENumericUpDown.ValueChanged
        ' CUShort rounds the decimal to the nearest even integer on a tie (2.5 becomes 2) and
        ' throws OverflowException outside 0 to 65535.
        ss.LeadingEdgeTimer = CUShort(LENumericUpDown.Value)
    End Sub

    Private Sub BlindNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlindNumericUpDown.ValueChanged
        ss.BlindTimer = CUShort(BlindNumericUpDown.Value)
    End Sub

    Private Sub TENumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TENumericUpDown.ValueChanged
        ss.TrailingEdgeTimer = CUShort(TENumericUpDown.Value)
    End Sub
End Class
