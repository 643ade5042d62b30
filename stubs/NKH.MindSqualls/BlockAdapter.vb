' Stand-in for NKH.MindSqualls' BlockAdapter, the link to a LEGO NXT brick over a serial port (an
' outside library and a device that cannot be had here). It is a simulated brick: it answers on
' any port, keeps uploaded programs by name, runs the last one started until stopped (without
' executing it, so it sends no messages), takes motor, servo and tone commands, and reads every
' sensor as 0.

''' <summary>A simulated NXT brick.</summary>
Public Class BlockAdapter

    ''' <summary>One drive command: motor power and tacho limit, or a servo move, or a tone.</summary>
    Public Structure doS
        Public setmotor As Boolean
        Public servo As Boolean
        Public tone As Boolean
        Public power As Integer
        Public tacholimit As Integer
        Public freq As Integer
        Public duration As Integer
    End Structure

    Private port As String
    Private connected As Boolean
    Private program As String
    Private ReadOnly files As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)

    ''' <summary>The brick's name on the port, or Nothing when no port is given.</summary>
    Public Function identify(ByVal port As String) As String
        If String.IsNullOrEmpty(port) Then Return Nothing
        Me.port = port
        connected = True
        Return "NXT@" & port
    End Function

    ''' <summary>Stores the file on the brick under name; a file put in RAM (toRam) also starts running.</summary>
    Public Function upload(ByVal file As String, ByVal name As String, ByVal toRam As Boolean) As String
        If Not connected Then Return "No NXT connected"
        If Not IO.File.Exists(file) Then Return "Upload failed: " & file & " not found"
        files(name) = IO.File.ReadAllBytes(file)
        If toRam Then program = name
        Return String.Format("Uploaded {0} ({1} bytes){2}", name, files(name).Length, If(toRam, ", running", String.Empty))
    End Function

    Public Function [stop]() As String
        If program Is Nothing Then Return "No program running"
        Dim s As String = "Stopped " & program
        program = Nothing
        Return s
    End Function

    Public ReadOnly Property running() As Boolean
        Get
            Return program IsNot Nothing
        End Get
    End Property

    ''' <summary>The next message the brick program sent; the simulated programs send none.</summary>
    Public Function rx() As String
        Return String.Empty
    End Function

    ''' <summary>Battery level in millivolts.</summary>
    Public ReadOnly Property batt() As Integer
        Get
            Return If(connected, 9000, 0)
        End Get
    End Property

    Public Function closeC() As String
        If Not connected Then Return "Not connected"
        connected = False
        program = Nothing
        Return "Closed NXT@" & port
    End Function

    Public ReadOnly Property isconnected() As Boolean
        Get
            Return connected
        End Get
    End Property

    ''' <summary>A sensor reading on port pt (type tp, operation op); the simulated sensors read 0.</summary>
    Public Function read(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
        If Not connected Then Throw New InvalidOperationException("No NXT connected")
        Return 0
    End Function

    Public Function drive(ByVal ds As doS, ByVal kind As String) As String
        If Not connected Then Return "No NXT connected"
        If ds.tone Then Return String.Format("tone {0} Hz {1} ms", ds.freq, ds.duration)
        Return String.Format("{0} power {1} tacho {2}", kind, ds.power, ds.tacholimit)
    End Function

    Public Function initC() As String
        If Not connected Then Return "No NXT connected"
        Return "NXT@" & port & " ready"
    End Function
End Class
