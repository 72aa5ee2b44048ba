' Stand-in for the HF2 instrument's text interface: it serves device dev316 on one TCP port, takes
' CRLF-ended command lines (cd, <path> <value>, subs, unsubs) and, while /dev316/auxins/0/sample is
' subscribed, streams the two aux input voltages that it was given.
Public Class HF2Server

    Private Const SamplePath As String = "/dev316/auxins/0/sample"
    Private Const Device As String = "/dev316"

    Private ReadOnly port As Integer
    Private ReadOnly log As TextWriter
    Private ReadOnly nodes As New Dictionary(Of String, String)
    Private ReadOnly connections As New Dictionary(Of TcpClient, Boolean) ' client -> subscribed to the sample
    Private listener As TcpListener
    Private aux0, aux1 As Double

    Public Sub New(ByVal port As Integer, ByVal log As TextWriter)
        Me.port = port
        Me.log = TextWriter.Synchronized(log)
    End Sub

    Public Sub Start()
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim acceptor As New Thread(AddressOf AcceptClients) With {.IsBackground = True}
        acceptor.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
        SyncLock connections
            For Each client In connections.Keys
                client.Close()
            Next
        End SyncLock
    End Sub

    Public Sub SetVoltages(ByVal auxInput1 As Double, ByVal auxInput2 As Double)
        SyncLock connections
            aux0 = auxInput1
            aux1 = auxInput2
        End SyncLock
    End Sub

    ''' <summary>The value last set on a node, or Nothing.</summary>
    Public Function NodeValue(ByVal path As String) As String
        SyncLock connections
            Dim value As String = Nothing
            nodes.TryGetValue(path.ToLowerInvariant(), value)
            Return value
        End SyncLock
    End Function

    Public ReadOnly Property Clients As Integer
        Get
            SyncLock connections
                Return connections.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>True while a connected client is subscribed to the aux input sample.</summary>
    Public ReadOnly Property Streaming As Boolean
        Get
            SyncLock connections
                Return connections.ContainsValue(True)
            End SyncLock
        End Get
    End Property

    Private Sub AcceptClients()
        Try
            Do
                Dim client = listener.AcceptTcpClient()
                SyncLock connections
                    connections(client) = False
                End SyncLock
                log.WriteLine("client connected from {0}", client.Client.RemoteEndPoint)
                Dim reader As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                reader.Start()
            Loop
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Dim stream = client.GetStream()
        Dim writer As New StreamWriter(stream, Text.Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
        Dim sender As New Thread(Sub() StreamSamples(client, writer)) With {.IsBackground = True}
        Try
            writer.WriteLine("HF2 stand-in text interface, serving dev316")
            sender.Start()
            Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
            Dim directory = "/"
            Dim line = reader.ReadLine()
            Do While line IsNot Nothing
                log.WriteLine("> " & line)
                Execute(client, line.Trim(), directory)
                line = reader.ReadLine()
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            ' The connection was closed under the read.
        End Try
        SyncLock connections
            connections.Remove(client)
        End SyncLock
        client.Close()
        log.WriteLine("client disconnected")
    End Sub

    Private Sub Execute(ByVal client As TcpClient, ByVal line As String, ByRef directory As String)
        Dim space = line.IndexOf(" "c)
        If space < 0 Then
            log.WriteLine("  unknown command")
            Exit Sub
        End If
        Dim word = line.Substring(0, space)
        Dim argument = line.Substring(space + 1).Trim()
        Dim path = Resolve(directory, If(word = "cd" OrElse word = "subs" OrElse word = "unsubs", argument, word))
        If path <> "/" AndAlso path <> Device AndAlso Not path.StartsWith(Device & "/") Then
            log.WriteLine("  no such device: " & path)
            Exit Sub
        End If
        SyncLock connections
            Select Case word
                Case "cd"
                    directory = path
                Case "subs", "unsubs"
                    If path = SamplePath Then connections(client) = (word = "subs")
                Case Else
                    nodes(path) = argument
            End Select
        End SyncLock
    End Sub

    Private Shared Function Resolve(ByVal directory As String, ByVal path As String) As String
        If Not path.StartsWith("/") Then path = directory.TrimEnd("/"c) & "/" & path
        path = path.TrimEnd("/"c).ToLowerInvariant()
        Return If(path = "", "/", path)
    End Function

    Private Sub StreamSamples(ByVal client As TcpClient, ByVal writer As StreamWriter)
        Try
            Do
                Thread.Sleep(200)
                Dim sample As String = Nothing
                SyncLock connections
                    If Not connections.ContainsKey(client) Then Exit Do
                    If connections(client) Then sample = String.Format("{0} Ch0={1} Ch1={2}", SamplePath, Volts(aux0), Volts(aux1))
                End SyncLock
                If sample IsNot Nothing Then writer.WriteLine(sample)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            ' The client has gone.
        End Try
    End Sub

    ''' <summary>Nine characters: sign or space, the volts and six decimals.</summary>
    Private Shared Function Volts(ByVal value As Double) As String
        Return value.ToString(" 0.000000;-0.000000", CultureInfo.InvariantCulture)
    End Function

End Class
