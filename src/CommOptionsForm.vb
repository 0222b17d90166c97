''' <summary>
''' Edits the baud rate and device address of a SensorSettings.Communications object in place. The
''' ShowDialog overload stores the object and loads the controls from it, and the change handlers
''' write each edit straight back to that same object, so edits are kept whether or not the dialog
''' is confirmed. Button1 hides this form, opens OptionsForm on the same object and passes on its
''' DialogResult.
''' </summary>
Public Class CommOptionsForm
    Dim ss As SensorSettings.Communications

    Overloads Sub ShowDialog(ByVal options As SensorSettings.Communications)
        ss = options

        BaudRateComboBox.Items.Clear()
        BaudRateComboBox.Items.AddRange(New String() {"9600", "19200", "38400", "57600"})
        ' ss is already set, so any change event raised here writes the loaded value back
        ' unchanged.
        BaudRateComboBox.Text = options.BaudRate.ToString

        DeviceAddressUpDown.Value = options.DeviceAddress

        PrefixLabel.Text = "0x" + options.Prefix
        PostfixLabel.Text = "0x" + options.Postfix

        If options.Prefix.StartsWith("003A") Then
            PrefixLabel.Text = ":## -- " + PrefixLabel.Text
        End If

        ' Only an exact "0D0A" postfix gets the CRLF tag; the prefix check above only needs a
        ' leading match.
        If options.Postfix = "0D0A" Then
            PostfixLabel.Text = "CRLF -- " + PostfixLabel.Text
        End If

        MyBase.ShowDialog()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        OptionsForm.ShowDialog(ss)
        DialogResult = OptionsForm.DialogResult
        Me.Close()
    End Sub

    Private Sub BaudRateComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BaudRateComboBox.SelectedIndexChanged
        If ss IsNot Nothing Then
            ' The combo text is assigned to BaudRate as a string.
            ss.BaudRate = BaudRateComboBox.Text
        End If
    End Sub

    Private Sub DeviceAddressUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeviceAddressUpDown.ValueChanged
        If ss IsNot Nothing Then
            ss.DeviceAddress = DeviceAddressUpDown.Value
        End If
    End Sub
End Class
