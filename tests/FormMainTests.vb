' FormMain as the program shows it, against the HF2 stand-in running in-process.
' All tests share port 8005, so they stay in this one class, which xunit runs one test at a time.
Public Class FormMainTests
    Implements IDisposable

    Private ReadOnly hf2 As New HF2Server(8005, TextWriter.Null)
    Private ReadOnly form As FormMain

    Public Sub New()
        ' The boxes show the readings in the current culture: the point culture makes them plain.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        hf2.Start()
        form = New FormMain()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        hf2.Stop()
    End Sub

    ''' <summary>Pumps the form's messages, so its timer ticks, until the condition holds or the time is up.</summary>
    Private Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 10000) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do Until condition()
            If watch.ElapsedMilliseconds > milliseconds Then Return False
            Application.DoEvents()
        Loop
        Return True
    End Function

    Private Function Readings() As String
        Return form.Controls("TextBoxCh0").Text & " " & form.Controls("TextBoxCh1").Text
    End Function

    Private Sub Click(ByVal buttonName As String)
        CType(form.Controls(buttonName), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ShowingTheFormConnectsAndSetsUpDev316()
        Assert.Equal("DEV316", form.Controls("LabelDevice").Text)
        Assert.True(PumpUntil(Function() hf2.NodeValue("/dev316/auxins/0/averaging") = "32768"))
        ' The welcome greeting holds no "Ch0=", so it is dropped and the boxes stay empty. With no
        ' data waiting, a tick reads nothing, so the window never waits on the 100 ms read timeout.
        Dim longest As Long
        Dim watch As New Stopwatch()
        PumpUntil(Function()
                      longest = Math.Max(longest, watch.ElapsedMilliseconds)
                      watch.Restart()
                      Return False
                  End Function, 500)
        Assert.Equal(" ", Readings())
        Assert.True(longest < 100, longest & " ms")
    End Sub

    <Fact>
    Public Sub SubscribeShowsTheLiveReadings()
        hf2.SetVoltages(0.229111, -1.5)
        Click("ButtonSubscribe")
        Assert.True(PumpUntil(Function() Readings() = "0.229111 -1.5"), Readings())
        hf2.SetVoltages(0.5, 0.25)
        Assert.True(PumpUntil(Function() Readings() = "0.5 0.25"), Readings())
    End Sub

    <Fact>
    Public Sub UnsubscribeStopsTheReadings()
        hf2.SetVoltages(1, 2)
        Click("ButtonSubscribe")
        Assert.True(PumpUntil(Function() Readings() = "1 2"), Readings())
        Click("ButtonUnsubscribe")
        Assert.True(PumpUntil(Function() Not hf2.Streaming))
        PumpUntil(Function() False, 1000) ' reads what was sent before the unsubscribe
        hf2.SetVoltages(3, 4)
        PumpUntil(Function() False, 1000)
        Assert.Equal("1 2", Readings())
    End Sub

    <Fact>
    Public Sub ClosingTheFormClosesTheConnection()
        Assert.True(PumpUntil(Function() hf2.Clients = 1))
        form.Close()
        Assert.True(PumpUntil(Function() hf2.Clients = 0))
    End Sub

End Class
