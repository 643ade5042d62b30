' Stands in for BotInterface.BotInterfaceC (an outside .NET wrapper over the Aseba/Dashel libraries
' that cannot be had here): the Thymio-II robot link vplib's asebaC drives. It is a plain stand-in
' with the members asebaC calls. It opens the serial port a Dashel target names ("ser:name=...",
' "ser:device=..."), asks the node for its description and reads variables with Aseba messages
' (length, source, type, payload; little-endian words). It holds no Aseba compiler, so load
' reports that it cannot turn the source into bytecode.
Imports System.IO.Ports
Imports System.Linq
Imports System.Text

Public Class BotInterfaceC
    Private Const GET_DESCRIPTION As Integer = &HA000
    Private Const GET_VARIABLES As Integer = &HA00B
    Private Const DESCRIPTION As Integer = &H9000
    Private Const VARIABLES As Integer = &H9005

    Private port As SerialPort
    Private node As Integer
    Private err As String = String.Empty

    ''' <summary>The node found by connect: its name, protocol version and memory sizes.</summary>
    Public desc As String = String.Empty

    ''' <summary>Opens the Dashel target and waits for the node's description.</summary>
    Public Function connect(ByVal target As String) As Boolean
        Try
            Dim dev As String = Nothing
            For Each kv As String In target.Substring(target.IndexOf(":"c) + 1).Split(";"c)
                Dim p() As String = kv.Split("="c)
                If p.Length <> 2 Then Continue For
                If p(0) = "device" Then dev = p(1)
                If p(0) = "name" Then
                    For Each n As String In SerialPort.GetPortNames
                        If n.IndexOf(p(1), StringComparison.OrdinalIgnoreCase) >= 0 Then dev = n
                    Next
                End If
            Next
            If Not target.StartsWith("ser:") OrElse dev Is Nothing Then
                err = "No serial port matches " & target
                Return False
            End If
            port = New SerialPort(dev, 115200) With {.ReadTimeout = 1000, .WriteTimeout = 1000}
            port.Open()
            send(GET_DESCRIPTION, 5)
            Dim r() As Byte = receive(DESCRIPTION)
            Dim l As Integer = r(0)
            Dim name As String = Encoding.ASCII.GetString(r, 1, l)
            desc = String.Format("node {0} ({1}), protocol {2}" & vbLf & "bytecode {3}, stack {4}, variables {5} words" & vbLf,
                                 name, node, word(r, 1 + l), word(r, 3 + l), word(r, 5 + l), word(r, 7 + l))
            Return True
        Catch ex As Exception
            err = "Can not connect to " & target & ": " & ex.Message
            If port IsNot Nothing AndAlso port.IsOpen Then port.Close()
            Return False
        End Try
    End Function

    ''' <summary>Aseba source has to be compiled to bytecode before it can be sent; this stand-in has no compiler.</summary>
    Public Function load(ByVal file As String) As Boolean
        If Not IO.File.Exists(file) Then
            err = "Can not read " & file
        Else
            err = "No Aseba compiler in this stand-in: " & IO.Path.GetFileName(file) & " was not sent to the robot"
        End If
        Return False
    End Function

    Public Function geterr() As String
        Return err
    End Function

    ''' <summary>
    ''' Reads vals.Length variables of node nodeid from address start: the first head entries are
    ''' the program's output code and argument, the rest its live values.
    ''' </summary>
    Public Sub getv2(ByVal vals() As Integer, Optional ByVal nodeid As Integer = 1, Optional ByVal start As Integer = 92, Optional ByVal head As Integer = 2)
        send(GET_VARIABLES, nodeid, start, vals.Length)
        Dim r() As Byte = receive(VARIABLES)
        For i As Integer = 0 To Math.Min(vals.Length, (r.Length - 2) \ 2) - 1
            vals(i) = BitConverter.ToInt16(r, 2 + i * 2)
        Next
    End Sub

    Private Sub send(ByVal type As Integer, ByVal ParamArray words() As Integer)
        Dim m As New List(Of Byte)
        For Each w As Integer In New Integer() {words.Length * 2, 0, type}.Concat(words)
            m.Add(CByte(w And 255))
            m.Add(CByte((w >> 8) And 255))
        Next
        port.Write(m.ToArray, 0, m.Count)
    End Sub

    ''' <summary>Reads messages until one of the given type comes and returns its payload.</summary>
    Private Function receive(ByVal type As Integer) As Byte()
        Dim until As Date = Now.AddSeconds(2)
        Do
            Dim h(5) As Byte
            fill(h)
            Dim p(word(h, 0) - 1) As Byte
            fill(p)
            If word(h, 4) = type Then
                If type = DESCRIPTION Then node = word(h, 2)
                Return p
            End If
        Loop While Now < until
        Throw New TimeoutException("no answer from the robot")
    End Function

    Private Sub fill(ByVal b() As Byte)
        Dim got As Integer
        Do While got < b.Length
            got += port.Read(b, got, b.Length - got)
        Loop
    End Sub

    Private Shared Function word(ByVal b() As Byte, ByVal at As Integer) As Integer
        Return b(at) Or (CInt(b(at + 1)) << 8)
    End Function
End Class
