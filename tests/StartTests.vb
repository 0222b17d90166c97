''' <summary>
''' The start, the panel size rule and the help file.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormReadsSettingsSetsUpTheGraphAndShowsTheVersion()
        Ui.Run(Sub()
                   Dim settings = Global.AlraZo.My.MySettings.Default
                   ' AutoConnect is off so the form opens without searching; Save persists the
                   ' values so that the form's Load reads them.
                   settings.AutoConnect = False
                   settings.DefaultGraphDuration = 3
                   settings.Save()
                   ' This is the default form instance from My.Forms, which is shown and then
                   ' closed.
                   Dim f As MainForm = Global.AlraZo.My.MyProject.Forms.MainForm
                   f.Show()
                   Try
                       Dim graph = CType(Member(f, "_SensorGraph"), SensorGraph)
                       Assert.Equal(3.0, graph.GraphDuration)
                       ' ShowDetect on and DetectColor DarkGreen are what the form sets up on its
                       ' graph.
                       Assert.True(graph.ShowDetect)
                       Assert.Equal(Color.DarkGreen, graph.Colors.DetectColor)
                       ' Load upgraded the settings to this version, and Timer1 shows it.
                       Assert.NotEqual("", settings.SettingsVersion)
                       Assert.True(WaitFor(Function() f.DebugLabel.Text.StartsWith("Version:"), 7000))
                       Assert.Equal("Version:" & settings.SettingsVersion, f.DebugLabel.Text)
                   Finally
                       f.Close()
                       ' The duration goes back to 5 and is saved in Finally, so later tests start
                       ' from that value.
                       settings.DefaultGraphDuration = 5
                       settings.Save()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PanelHeightIsTheTallestThatFitsAllPanels()
        Ui.Run(Sub()
                   Dim f As New MainForm
                   ' The comment's example: 1 row gives 125, 2 rows 250, 3 rows 200.
                   Assert.Equal(250, CInt(Invoke(f, "GetPanelHeight", New Size(1000, 600), New Size(200, 100), 4)))
                   ' No panels: the full height.
                   Assert.Equal(600, CInt(Invoke(f, "GetPanelHeight", New Size(1000, 600), New Size(200, 100), 0)))
                   ' The form was never shown, so it is disposed rather than closed.
                   f.Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpFileLiesBesideTheProgram()
        ' CodeBase is a URI, so it is turned into a local path to find the program's folder; a PDF
        ' file begins with the bytes "%PDF".
        Dim folder = IO.Path.GetDirectoryName(New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath)
        Dim pdf = IO.File.ReadAllBytes(IO.Path.Combine(folder, "AlraZo.pdf"))
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(pdf, 0, 4))
    End Sub
End Class
