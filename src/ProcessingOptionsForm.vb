''' <summary>
''' Edits a SensorSettings.Processing object in a modal dialog. The ShowDialog overload stores the
''' object in ss, loads each control from it, and then shows the form. While the form is open, each
''' control's change handler writes the new value straight back into ss, so edits are applied as
''' they happen rather than when the dialog closes.
''' </summary>
Public Class ProcessingOptionsForm
    ''' <summary>
    ''' Object being edited; ShowDialog assigns it before loading any control, and every change
    ''' handler writes into it.
    ''' </summary>
    Dim ss As SensorSettings.Processing


    ''' <summary>
    ''' Displays a dialog box with the given processing options for editing.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal options As SensorSettings.Processing)
        Me.ss = options
        ' Clearing first stops repeated calls from duplicating the items. It also resets
        ' SelectedIndex to -1, so a ResponseTime with no matching case is left with no selection.
        Me.ResponseTimeComboBox.Items.Clear()
        Me.ResponseTimeComboBox.Items.AddRange(New String() {"60µs - High Speed", "125µs - Standard", "450µs - High Resolution/Long Range"})
        ' Setting SelectedIndex raises SelectedIndexChanged, which writes the same value back into
        ' ss.
        Select Case ss.ResponseTime
            Case SensorSettings.Processing.ResponseTimeOption.High_Speed_60µs
                Me.ResponseTimeComboBox.SelectedIndex = 0
            Case SensorSettings.Processing.ResponseTimeOption.Standard_125µs
                Me.ResponseTimeComboBox.SelectedIndex = 1
            Case SensorSettings.Processing.ResponseTimeOption.High_Resolution_450µs
                Me.ResponseTimeComboBox.SelectedIndex = 2
        End Select

        If ss.DetectMode = SensorSettings.Processing.DetectModeEnum.LightOn Then
            Me.LORadioButton.Checked = True
        Else
            Me.DORadioButton.Checked = True
        End If

        Me.ACTCheckBox.Checked = ss.ContrastTracking


        ' The parameterless base ShowDialog blocks until the form closes. Its DialogResult is
        ' discarded, so changes already written to ss are kept however the dialog is closed.
        Me.ShowDialog()
    End Sub

    Private Sub ResponseTimeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResponseTimeComboBox.SelectedIndexChanged
        ' Indices follow the order of the items added in ShowDialog, for example 2 maps to
        ' High_Resolution_450µs; -1 matches no case and leaves ResponseTime unchanged.
        Select Case Me.ResponseTimeComboBox.SelectedIndex
            Case 0
                Me.ss.ResponseTime = SensorSettings.Processing.ResponseTimeOption.High_Speed_60µs
            Case 1
                Me.ss.ResponseTime = SensorSettings.Processing.ResponseTimeOption.Standard_125µs
            Case 2
                Me.ss.ResponseTime = SensorSettings.Processing.ResponseTimeOption.High_Resolution_450µs
        End Select
    End Sub

    ''' <summary>
    ''' Only this button's event is handled, so dark-on reaches ss only when this button becomes
    ''' unchecked.
    ''' </summary>
    Private Sub LORadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LORadioButton.CheckedChanged
        If Me.LORadioButton.Checked Then
            ss.DetectMode = SensorSettings.Processing.DetectModeEnum.LightOn
        Else
            ss.DetectMode = SensorSettings.Processing.DetectModeEnum.DarkOn
        End If
    End Sub

    ''' <summary>
    ''' Also raised when ShowDialog loads the checkbox, which rewrites the current value.
    ''' </summary>
    Private Sub ACTCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACTCheckBox.CheckedChanged
        If ACTCheckBox.Checked Then
            ss.ContrastTracking = True
        Else
            ss.ContrastTracking = False
        End If
    End Sub
End Class
