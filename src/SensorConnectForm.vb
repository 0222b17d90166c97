''' <summary>
''' Lets the user choose how to reach a sensor bus and returns the choice through two read-only
''' properties. Reset refills every combo box each time the form is shown, restoring port, protocol,
''' baud rate and the fast-rate flag from user settings. The connect button saves those four back
''' and closes with OK. Callers read SelectedBusOptions and SelectedUnitAddress after the dialog
''' returns, once the combo text is final.
''' </summary>
Public Class SensorConnectForm

    Public ReadOnly Property SelectedBusOptions() As SensorNetwork.BusOptions
        Get
            ' Display labels become bus values here, so the " (default)" tag on list entries never
            ' reaches the bus.
            Dim b As New SensorNetwork.BusOptions
            b.Add("PortName", PortNameComboBox.Text)
            b.Add("Protocol", ProtocolComboBox.Text)
            b.Add("BaudRate", BaudRateComboBox.Text.Replace(" (default)", ""))
            b.Add("Prefix", PrefixComboBox.Text.Replace(" (default)", ""))
            ' CRLF must be replaced before CR, or "CRLF (default)" would become a carriage return
            ' followed by "LF".
            b.Add("Postfix", PostfixComboBox.Text.Replace(" (default)", "").Replace("CRLF", vbCrLf).Replace("CR", vbCr))
            ' Empty text or MODBUS/ASCII adds no detect timeout.
            If b("Protocol").StartsWith("DCS") Then
                b.Add("DetectTimeout", "50")
            End If
            If MaxRateCheckBox.Checked Then
                b.Add("UseFastBaudRate", "True")
                b.Add("FastBaudCommand", "w02210016")
                b.Add("FastBaudRate", "460800")
            End If
            Return b
        End Get
    End Property

    Public ReadOnly Property SelectedUnitAddress() As String
        Get
            Return UnitAddressComboBox.Text
        End Get
    End Property

    Private Sub SensorConnectForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Reset()
    End Sub

    Public Sub Reset()
        PortNameComboBox.Items.Clear()
        PortNameComboBox.Items.Add("AUTO")
        PortNameComboBox.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
        ' With no saved match, FindString returns -1 and the box starts with nothing selected.
        PortNameComboBox.SelectedIndex = PortNameComboBox.FindString(My.Settings.DefaultPortName)
        ProtocolComboBox.Items.Clear()
        ProtocolComboBox.Items.AddRange(New String() {"DCS", "MODBUS/ASCII"})
        ProtocolComboBox.SelectedIndex = ProtocolComboBox.FindString(My.Settings.DefaultProtocol)
        ' The hidden protocol box is still read by SelectedBusOptions and saved, so its restored
        ' value keeps applying.
        ProtocolLabel.Hide()
        ProtocolComboBox.Hide()
        BaudRateComboBox.Items.Clear()
        BaudRateComboBox.Items.AddRange(New String() {"9600 (default)", "19200", "38400", "57600"})
        BaudRateComboBox.SelectedIndex = BaudRateComboBox.FindString(My.Settings.DefaultBaudRate)
        PrefixComboBox.Items.Clear()
        PrefixComboBox.Items.AddRange(New String() {"^", ":## (default)", "##_"})
        ' Prefix and postfix are not saved, so every Reset returns them to their default entries.
        PrefixComboBox.SelectedIndex = 1
        PostfixComboBox.Items.Clear()
        PostfixComboBox.Items.AddRange(New String() {"CR", "CRLF (default)"})
        PostfixComboBox.SelectedIndex = 1
        UnitAddressComboBox.Items.Clear()
        UnitAddressComboBox.Items.AddRange(New String() {"AUTO: 1-19", "AUTO: 1-247"})
        UnitAddressComboBox.SelectedIndex = 0
        MaxRateCheckBox.Checked = My.Settings.Overspeed
        If My.Computer.Name = "DEVBOX01" Then
            MaxRateCheckBox.Visible = True
        End If
    End Sub

    Private Sub ConnectSearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectSearchButton.Click
        My.Settings.DefaultPortName = PortNameComboBox.Text
        My.Settings.DefaultProtocol = ProtocolComboBox.Text
        ' The saved text keeps its " (default)" tag, and FindString's prefix match in Reset still
        ' finds that entry.
        My.Settings.DefaultBaudRate = BaudRateComboBox.Text
        My.Settings.Overspeed = MaxRateCheckBox.Checked
        My.Settings.Save()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
