' The jobs through FormMain as the program shows it, against the HF2 stand-in running in-process.
' All tests share port 8005, so they stay in this one class, which xunit runs one test at a time.
Public Class FormMainTests
    Implements IDisposable

    Private ReadOnly hf2 As New HF2Server(8005, TextWriter.Null)
    Private ReadOnly form As FormMain

    Public Sub New()
        hf2.Start()
        form = New FormMain()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        hf2.Stop()
    End Sub

    ''' <summary>Pumps the form's messages, so its timer ticks, until the condition holds or 10 s pass.</summary>
    Private Function PumpUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do Until condition()
            If watch.ElapsedMilliseconds > 10000 Then Return False
            Application.DoEvents()
        Loop
        Return True
    End Function

    <Fact>
    Public Sub ShowingTheFormConnectsAndSetsUpDev316()
        Assert.Equal("DEV316", form.Controls("Label3").Text)
        Assert.True(PumpUntil(Function() hf2.NodeValue("/dev316/auxins/0/averaging") = "32768"))
    End Sub

End Class
