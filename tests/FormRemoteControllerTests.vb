''' <summary>
''' Holds the one window of the test run that starts messaging as "VBRemoteController": the name
''' stays held until the process ends, so every test shares it.
''' </summary>
Public Class StartedForm
    Implements IDisposable

    Public ReadOnly Form As New FormRemoteController()
    ''' <summary>What the window showed when it had started, as Describe tells it.</summary>
    Public ReadOnly AtStart As String

    Public Sub New()
        Form.Show()
        AtStart = Describe(Form)
    End Sub

    ''' <summary>The status text and colour, and whether Measurement, Abort and Save are enabled.</summary>
    Public Shared Function Describe(form As Form) As String
        Dim status As Control = form.Controls("TextBoxStatus")
        Return String.Join(" ", status.Text, status.BackColor.Name, form.Controls("ButtonMeasurement").Enabled,
                           form.Controls("ButtonAbort").Enabled, form.Controls("ButtonSave").Enabled)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
    End Sub
End Class

''' <summary>
''' Drives the real window with the stand-in measurement program holding "ME" (make test starts it).
''' </summary>
Public Class FormRemoteControllerTests
    Implements IClassFixture(Of StartedForm)

    Private ReadOnly started As StartedForm
    Private ReadOnly form As FormRemoteController

    Public Sub New(started As StartedForm)
        Me.started = started
        form = started.Form
        ' As Application.Run does, so that MeasurementWorker's completion runs on this thread.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    Private Function Find(name As String) As Control
        Return form.Controls(name)
    End Function

    Private Sub Click(name As String)
        CType(Find(name), Button).PerformClick()
    End Sub

    ''' <summary>Pumps the window's messages until done holds, for 10 seconds at the most.</summary>
    Private Sub PumpUntil(done As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddSeconds(10)
        While Not done() AndAlso Date.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(done(), "the window did not get there in time")
    End Sub

    Private Sub Measure()
        Click("ButtonMeasurement")
        PumpUntil(Function() Find("ButtonMeasurement").Enabled)
    End Sub

    <Fact>
    Public Sub StartsAtInitOkAndASecondWindowAtInitNg()
        Assert.Equal("INIT OK Green True True False", started.AtStart)

        Using second As New FormRemoteController()
            second.Show()
            Assert.Equal("INIT NG Red False False False", StartedForm.Describe(second))
        End Using
    End Sub

    <Fact>
    Public Sub MeasurementEnablesSaveOnlyOnOk()
        Measure()
        Assert.Equal("OK Green True True True", StartedForm.Describe(form))

        Find("TextBoxDestination").Text = "NOBODY"
        Try
            Measure()
            Assert.Equal("(null) Red True True False", StartedForm.Describe(form))
        Finally
            Find("TextBoxDestination").Text = "ME"
        End Try
    End Sub

    <Fact>
    Public Sub SaveWritesTheMeasurementToThePath()
        Dim path As String = IO.Path.GetTempFileName()
        Dim unwritable As String = Find("TextBoxSavePath").Text
        Measure()
        Try
            Find("TextBoxSavePath").Text = path
            Click("ButtonSave")
            Assert.Equal("WinMsgScript::saveData(""" + path + """)", Find("TextBoxCommand").Text)
            Assert.Equal("OK Green True True True", StartedForm.Describe(form))
            Assert.StartsWith("measurement ", IO.File.ReadAllText(path))

            ' The default path, C:/users/..., can't be written on this machine.
            Find("TextBoxSavePath").Text = unwritable
            Click("ButtonSave")
            Assert.StartsWith("ERROR: cannot write " + unwritable, Find("TextBoxStatus").Text)
            Assert.Equal(Color.Red, Find("TextBoxStatus").BackColor)
        Finally
            Find("TextBoxSavePath").Text = unwritable
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub AbortEndsARunningMeasurement()
        Dim limit As Date = Date.Now.AddMilliseconds(300)
        Click("ButtonMeasurement")
        PumpUntil(Function() Date.Now > limit)
        Click("ButtonAbort")
        PumpUntil(Function() Find("ButtonMeasurement").Enabled)
        Assert.NotEqual("OK", Find("TextBoxStatus").Text)
        Assert.EndsWith(" Red True True False", StartedForm.Describe(form))
    End Sub
End Class
