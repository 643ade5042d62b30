' Starts the Propeller board / PropScope card stand-in (PtyBoard.vb) where the program's port scan
' finds it: PropBoard.exe [scope] [/dev/ttyUSB<n>]; without a port it takes the first free
' /dev/ttyUSB<n>. Each time the program opens the port the board starts afresh (as a reset does);
' its hub memory stays. Ctrl+C removes the link.

Module Program
    Sub Main(ByVal args() As String)
        Dim scope As Boolean = args.Contains("scope")
        Dim link As String = args.FirstOrDefault(Function(a) a.StartsWith("/"))
        If link Is Nothing Then
            ' A link left by a killed run points nowhere and is taken again.
            link = Enumerable.Range(0, 100).Select(Function(i) "/dev/ttyUSB" & i).First(Function(f) Not File.Exists(f))
            File.Delete(link)
        End If
        Dim hub(32767) As Byte, pair As PtyPair = Nothing
        AddHandler Console.CancelKeyPress, Sub(o, e)
                                               If pair IsNot Nothing Then pair.Dispose()
                                               Environment.Exit(0)
                                           End Sub
        Console.WriteLine("{0} on {1} (Ctrl+C ends it)", If(scope, "PropScope card", "Propeller board"), link)
        Do
            pair = New PtyPair(link, True)
            While Not pair.ready(1000) AndAlso Not pair.p.HasExited
            End While
            If pair.p.HasExited AndAlso pair.p.ExitCode <> 0 Then
                Console.Error.WriteLine("socat could not make " & link)
                Environment.Exit(1)
            End If
            If Not pair.ready(0) Then pair.Dispose() : Continue Do
            Using b As New PtyBoard(pair) With {.hub = hub, .scope = scope}
                b.serve()
            End Using
        Loop
    End Sub
End Module
