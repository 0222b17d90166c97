Imports System.Threading

' All tests share one sensor line and one window system, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on one long-lived UI thread, as the program's forms run on one, and drives the
''' program's modal dialogs from there.
''' </summary>
Module Ui
    Private Host As Control

    Public Sub Run(ByVal action As Action)
        If Host Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim t As New Thread(Sub()
                                    Host = New Control()
                                    Host.CreateControl()
                                    Dim h As IntPtr = Host.Handle
                                    ready.Set()
                                    Application.Run()
                                End Sub)
            t.IsBackground = True
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            ready.WaitOne()
        End If
        Dim failure As Exception = Nothing
        Host.Invoke(Sub()
                        Try
                            action()
                        Catch ex As Exception
                            failure = ex
                        End Try
                    End Sub)
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Keeps the UI thread's messages flowing until the condition holds or the time is up.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 8000) As Boolean
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do
            If condition() Then Return True
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Now < until
        Return condition()
    End Function

    Public Sub Pump(ByVal milliseconds As Integer)
        WaitFor(Function() False, milliseconds)
    End Sub

    ''' <summary>
    ''' Once a form of type T (with the given title, where one is given) is shown by the code under
    ''' test, hands it to the action. Failures there would end in the program's error dialog, so
    ''' the action records what it saw and the test asserts afterwards.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(ByVal action As Action(Of T), Optional ByVal title As String = Nothing)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is T AndAlso f.Visible AndAlso (title Is Nothing OrElse f.Text = title) Then
                                           timer.Stop()
                                           timer.Dispose()
                                           action(CType(f, T))
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next dialog with the given title, typing text into its first box that takes it
    ''' (the file name of a file dialog, the value of an input box) and pressing its button.
    ''' </summary>
    Public Sub Answer(ByVal title As String, ByVal text As String, ByVal button As String)
        WhenShown(Of Form)(Sub(f)
                               Find(f, Function(c) (TypeOf c Is TextBox OrElse c.GetType() Is GetType(ComboBox)) AndAlso Not c.Text.Contains("(*.")).Text = text
                               CType(Find(f, Function(c) TypeOf c Is Button AndAlso c.Text = button), Button).PerformClick()
                           End Sub, title)
    End Sub

    Private Function Find(ByVal parent As Control, ByVal test As Func(Of Control, Boolean)) As Control
        For Each c As Control In parent.Controls
            If test(c) Then Return c
            Dim inner As Control = Find(c, test)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim t As Type = target.GetType()
        Do
            ' A WithEvents field is a property over a hidden field.
            Dim field = t.GetField(name, flags)
            If field IsNot Nothing Then Return field.GetValue(target)
            Dim prop = t.GetProperty(name, flags)
            If prop IsNot Nothing Then Return prop.GetValue(target)
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingMemberException(name)
    End Function

    Public Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, args)
    End Function
End Module

''' <summary>
''' The sensor line that the test command starts (stubs/sensor-line.sh): sensors 1, 2 and 5.
''' </summary>
Module Line
    Public ReadOnly Port As String = If(Environment.GetEnvironmentVariable("SENSOR_PORT"), "/dev/ttyUSB0")

    ''' <summary>
    ''' Bus options as the connect dialog gives them, with the line's port chosen.
    ''' </summary>
    Public Function Options() As SensorNetwork.BusOptions
        Dim f As New SensorConnectForm
        f.Reset()
        f.PortNameComboBox.SelectedItem = Port
        Return f.SelectedBusOptions
    End Function

    Public Function Search(ByVal unit As String) As SensorNetwork
        Dim net As New SensorNetwork
        net.Search(Options(), unit)
        Return net
    End Function

    ''' <summary>
    ''' Searches one address on the line, runs the test on the sensor found, and closes the line.
    ''' </summary>
    Public Sub OnSensor(ByVal id As String, ByVal test As Action(Of SensorNetwork.SensorDrop))
        Ui.Run(Sub()
                   Dim net = Search(id)
                   Try
                       test(net.Drops(0))
                   Finally
                       Close(net)
                   End Try
               End Sub)
    End Sub

    Public Sub Close(ByVal net As SensorNetwork)
        For Each b As SensorNetwork.SensorBus In net.Buses
            b.Disconnect()
        Next
    End Sub

    ''' <summary>
    ''' Opens the program's main window on the line without searching at start, searches as
    ''' "Sensors..." does, runs the test, and stops polling and closes the window after.
    ''' </summary>
    Public Sub WithMainForm(ByVal test As Action(Of MainForm))
        Ui.Run(Sub()
                   Global.AlraZo.My.MySettings.Default.AutoConnect = False
                   Global.AlraZo.My.MySettings.Default.DefaultPortName = Port
                   Dim f As MainForm = Global.AlraZo.My.MyProject.Forms.MainForm
                   f.Show()
                   Try
                       f.FindAndShowAllSensors()
                       test(f)
                   Finally
                       f.TheBackgroundWorker.CancelAsync()
                       WaitFor(Function() Not f.TheBackgroundWorker.IsBusy, 15000)
                       Close(CType(Member(f, "_SNet"), SensorNetwork))
                       f.Close()
                       Application.DoEvents()
                   End Try
               End Sub)
    End Sub

    Public Function Drop(ByVal f As MainForm, ByVal id As Integer) As SensorNetwork.SensorDrop
        Return CType(Member(f, "_SNet"), SensorNetwork).Drops.First(Function(d) d.ID = id)
    End Function

    ''' <summary>
    ''' A register's value, read as the program reads one.
    ''' </summary>
    Public Function Register(ByVal d As SensorNetwork.SensorDrop, ByVal address As String) As Integer
        Return Convert.ToInt32(d.Request("r" & address).Substring(5), 16)
    End Function
End Module
