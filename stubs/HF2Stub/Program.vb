' Stand-in for the HF2 instrument: serves its text interface on localhost port 8005. Each line typed
' on standard input, "<aux input 1> <aux input 2>", sets the two voltages it streams.
Module Program

    Sub Main()
        Dim server As New HF2Server(8005, Console.Out)
        server.Start()
        Console.WriteLine("HF2 stand-in on localhost:8005. Type ""<aux input 1> <aux input 2>"" to set the voltages.")
        Dim line = Console.ReadLine()
        Do While line IsNot Nothing
            Dim parts = line.Split(New Char() {" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
            Dim auxInput1, auxInput2 As Double
            If parts.Length = 2 AndAlso Double.TryParse(parts(0), NumberStyles.Float, CultureInfo.InvariantCulture, auxInput1) _
                AndAlso Double.TryParse(parts(1), NumberStyles.Float, CultureInfo.InvariantCulture, auxInput2) Then
                server.SetVoltages(auxInput1, auxInput2)
            Else
                Console.WriteLine("expected: <aux input 1> <aux input 2>")
            End If
            line = Console.ReadLine()
        Loop
        server.Stop()
    End Sub

End Module
