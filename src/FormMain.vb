Imports System.Net.Sockets
Imports System.Threading
Imports System.IO

Public Class FormMain

    Public client As TcpClient   ' Our TCP connection to HF2
    Public stream As NetworkStream
    Public sr As StreamReader
    Public connected As Boolean

    Private Sub sendCommand(ByVal send As String)

        ' If the connection failed at load or was lost, commands are silently dropped.
        If connected = False Then
            Exit Sub
        End If

        ' Call this function when you want to send a command

        ' remember to add a carriage return
        send = send & vbCr & vbLf

        ' We need to convert the string to a byte array
        Dim bytes As Byte()
        ' Characters outside ASCII are sent as '?'.
        bytes = System.Text.Encoding.ASCII.GetBytes(send)

        Try
            stream.Write(bytes, 0, bytes.Length)
        Catch
            ' The connection is lost
            connected = False
        End Try

    End Sub

    Private Function readBack() As String

        ' Call this function when you requst data from the HF2
        ' It will return a string containing the response

        If connected = False Then
            Return ("")
        End If

        Dim output As New Text.StringBuilder

        Try
            ' We use sr.Peek to determine if we have something to read: it gives -1 when the reader's
            ' buffer is empty, so the stream is asked too
            If sr.Peek >= 0 OrElse stream.DataAvailable Then
                ' Only one line is consumed per tick.
                output.Append(sr.ReadLine + vbCr + vbLf)
            End If
            Return (output.ToString)
        Catch
            ' A read that times out leaves the connection up; a lost or reset one does not
            connected = client.Connected
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' This runs on the UI thread every tick, so each tick can stall the window for up to the read
    ''' timeout.
    ''' </summary>
    Private Sub TimerReceive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerReceive.Tick

        Dim incomingdata As String

        incomingdata = readBack()

        ' Lines without "Ch0=", such as command replies, are dropped. Ch1 is taken from the same
        ' line.
        If incomingdata.IndexOf("Ch0=") = -1 Then Exit Sub

        TextBoxCh0.Text = parseAux0(incomingdata).ToString
        TextBoxCh1.Text = parseAux1(incomingdata).ToString

    End Sub

    ''' <summary>
    ''' Any failure returns 0, so a real zero reading and a parse error look the same.
    ''' </summary>
    Private Function parseAux0(ByVal s As String) As Double

        ' Extract the Aux 1 value from the input stream. The starting position of the value
        ' in the stream will depend upon how many sampel.auxin.0 subscriptions are take together

        ' For this example we only have a single susbscription, so it is:-
        ' s.Substring(s.IndexOf("Ch0=") + 4, 9)
        ' Will return the following character sequence from the incoming stream
        ' " 0.229111" etc
        ' So we just convert it to a double and return it

        Try
            ' Remove any commas from the input stream
            s = s.Replace(",", "")

            ' Extract the value we want
            Dim temp As String
            ' Takes exactly 9 characters after "Ch0=", e.g. " 0.229111". If fewer remain,
            ' Substring throws and 0 is returned.
            temp = s.Substring(s.IndexOf("Ch0=") + 4, 9)

            ' Convert it to a double
            parseAux0 = Double.Parse(temp, Globalization.CultureInfo.InvariantCulture)
        Catch

            ' Catch any exception, just return a zero
            parseAux0 = 0
        End Try

    End Function

    Private Function parseAux1(ByVal s As String) As Double

        Try
            ' Remove any commas from the input stream
            s = s.Replace(",", "")

            ' Extract the value we want
            Dim temp As String
            temp = s.Substring(s.IndexOf("Ch1=") + 4, 9)

            ' Convert it to a double
            parseAux1 = Double.Parse(temp, Globalization.CultureInfo.InvariantCulture)

        Catch
            ' Catch any exception, just return a zero
            parseAux1 = 0
        End Try

    End Function

    Private Sub FormMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Close any TCP connections
        If sr IsNot Nothing Then
            ' Closing the reader also closes the underlying network stream.
            sr.Close()
        End If

    End Sub

    Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Here we make the TCP connection to HF2, change "localhost" to the IP address of the HF2.
        Try

            client = New TcpClient("localhost", 8005)
            stream = client.GetStream
            sr = New IO.StreamReader(stream)

            connected = True

            ' Each read blocks for at most 100 ms. When no data arrives in that time, the read
            ' throws and readBack returns an empty string.
            stream.ReadTimeout = 100

            ' This short delay is here to wait for the HF2 to send its initial welcome greeting
            Thread.Sleep(1000)

            ' This tells us that the DEV316 is connected and ready
            ' remove this or change this to your own device
            LabelDevice.Text = "DEV316"

            ' The averaging path below is relative, so this must be sent first.
            sendCommand("cd dev316")
            sendCommand("auxins/0/averaging 32768")


        Catch
            MsgBox("Error connecting to HF2")
        End Try

    End Sub

    Private Sub ButtonSubscribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSubscribe.Click

        ' Subscribe to changes in the value of the Aux Inputs for a given device

        ' Tips:-
        ' Some devices take a long time to respond to data requests
        ' and using this method saves the CPU having to hang around waiting for a response
        ' Unfortunately the rate of data updates is not very reliable, so don't use this 
        ' technique for anything that needs to happen at a known time interval

        sendCommand("subs auxins/0/sample")

    End Sub

    Private Sub ButtonUnsubscribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnsubscribe.Click

        ' Unsubscribe from updates of the AuxIn for a given device

        sendCommand("unsubs auxins/0/sample")

    End Sub

End Class
