''' <summary>
''' Shows and changes the AUX mode of a sensor drop. Assigning NetworkDrop reads register 0102 at
''' once and sets ActiveModeLabel to the mode found there. Each button writes one fixed mode word to
''' the same register with a "w0102" request, calls InvalidateSettings on the drop and closes the
''' form. NetworkDrop must be set before any button is clicked, since the handlers use _drop without
''' checking it for Nothing.
''' </summary>
Public Class AUXForm

    Private _drop As SensorNetwork.SensorDrop

    Public Property NetworkDrop() As SensorNetwork.SensorDrop
        Get
            Return _drop
        End Get
        Set(ByVal value As SensorNetwork.SensorDrop)
            _drop = value
            ' The label is refreshed on every assignment; assigning Nothing shows "(unknown)".
            ReadSettings()
        End Set
    End Property

    Private Sub ReadSettings()
        If _drop IsNot Nothing Then
            Dim r0102s As String
            ' Skips the first five characters, the length of the "r0102" command, and keeps the
            ' rest as hex text; a reply shorter than five characters throws.
            r0102s = _drop.Request("r0102").Substring(5)

            Dim active_mode As AUXModes

            ' Parses the text as base 16, so "0011" gives 17, which is InputOn; non-hex text or a
            ' value above FFFF throws. CType does not check the enum, so unlisted values reach the
            ' final Else.
            active_mode = CType(Convert.ToUInt16(r0102s, 16), AUXModes)

            If active_mode = AUXModes.RemoteAutoset Then
                ActiveModeLabel.Text = "Active Mode: Remote Autoset"
            ElseIf active_mode = AUXModes.ActionAlertOff OrElse active_mode = AUXModes.ActionAlertOn Then
                ActiveModeLabel.Text = "Active Mode: Action Alert"
            ElseIf active_mode = AUXModes.InputOff OrElse active_mode = AUXModes.InputOn Then
                ActiveModeLabel.Text = "Active Mode: Remote Input"
            ElseIf active_mode = AUXModes.Output_ON Then
                ActiveModeLabel.Text = "Active Mode: Output ON"
            ElseIf active_mode = AUXModes.Output_OFF Then
                ActiveModeLabel.Text = "Active Mode: Output OFF"
            Else
                ActiveModeLabel.Text = "Active Mode: (unknown)"
            End If
        Else
            ActiveModeLabel.Text = "Active Mode: (unknown)"
        End If
    End Sub

    ''' <summary>
    ''' The 16-bit words read from and written to register 0102.
    ''' </summary>
    Enum AUXModes As UInt16
        RemoteAutoset = &HFFFF
        Output_OFF = &H0      ' 00 00 Output OFF
        Output_ON = &H1       ' 00 01 Output ON
        ActionAlertOff = &H2  ' 00 02 Action Alert output (trans. to 5 V)
        ActionAlertOn = &H3   ' 00 03 Action Alert output (trans. to 0 V)
        InputOff = &H10       ' 00 10 Remote Input (assert low)
        InputOn = &H11        ' 00 11 Remote Input (assert high)
    End Enum

    Private Sub RemoteAutosetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoteAutosetButton.Click
        _drop.Request("w0102FFFF")
        ' Read-back the settings
        _drop.InvalidateSettings()
        Me.Close()
    End Sub

    Private Sub RemoteInputButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoteInputButton.Click
        ' Always writes 0010, the assert-low Remote Input value.
        _drop.Request("w01020010")
        ' Read-back the settings
        _drop.InvalidateSettings()
        Me.Close()
    End Sub

    Private Sub ActionAlertButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionAlertButton.Click
        ' Always writes 0002, the ActionAlertOff value.
        _drop.Request("w01020002")
        ' Read-back the settings
        _drop.InvalidateSettings()
        Me.Close()
    End Sub

    Private Sub PNPOffButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PNPOffButton.Click
        _drop.Request("w01020000")
        ' Read-back the settings
        _drop.InvalidateSettings()
        Me.Close()
    End Sub

    Private Sub PNPOnButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PNPOnButton.Click
        _drop.Request("w01020001")
        ' Read-back the settings
        _drop.InvalidateSettings()
        Me.Close()
    End Sub
End Class
