' Stand-in for BotInterface.BotInterfaceC, the .NET link to a Thymio-II robot through Aseba and
' Dashel (an outside library and a robot that cannot be had here). It is a simulated robot: it
' answers on any "ser:name=<port>" target, takes an Aseba source whose blocks are closed, and
' describes it; it does not run the program, so the values it reports stay 0.
Imports System.Text.RegularExpressions

Public Class BotInterfaceC
    Private target As String
    Private lastError As String = String.Empty
    Private description As String = String.Empty

    ''' <summary>Connects to a Dashel target such as "ser:name=ttyACM0".</summary>
    Public Function connect(ByVal target As String) As Boolean
        Dim m As Match = Regex.Match(If(target, String.Empty), "^ser:name=(.+)$")
        If Not m.Success Then
            lastError = "Cannot connect to target " & target
            Return False
        End If
        Me.target = m.Groups(1).Value
        lastError = String.Empty
        Return True
    End Function

    ''' <summary>Loads an Aseba source. Each if, while, for and when needs its end; an error is
    ''' given as "line L, column C : text", as the Aseba compiler gives it.</summary>
    Public Function load(ByVal file As String) As Boolean
        If target Is Nothing Then
            lastError = "Not connected"
            Return False
        End If
        If Not IO.File.Exists(file) Then
            lastError = "Cannot open " & file
            Return False
        End If
        Dim lines As String() = IO.File.ReadAllLines(file)
        Dim open As New Stack(Of Integer())
        Dim vars As New List(Of String)
        For i As Integer = 0 To lines.Length - 1
            Dim code As String = lines(i).Split("#"c)(0)
            For Each t As Match In Regex.Matches(code, "\b(if|while|for|when|end|var)\b\s*(\w*)")
                Select Case t.Groups(1).Value
                    Case "var"
                        vars.Add(t.Groups(2).Value)
                    Case "end"
                        If open.Count = 0 Then
                            lastError = String.Format("line {0}, column {1} : end without a block to close", i + 1, t.Index + 1)
                            Return False
                        End If
                        open.Pop()
                    Case Else
                        open.Push(New Integer() {i + 1, t.Index + 1})
                End Select
            Next
        Next
        If open.Count > 0 Then
            Dim p As Integer() = open.Peek()
            lastError = String.Format("line {0}, column {1} : block is not closed by end", p(0), p(1))
            Return False
        End If
        description = String.Format("Thymio-II on {0}" & vbLf & "program {1}: {2} lines" & vbLf & "variables: {3}" & vbLf,
                                    target, IO.Path.GetFileName(file), lines.Length, String.Join(" ", vars))
        lastError = String.Empty
        Return True
    End Function

    Public Function geterr() As String
        Return lastError
    End Function

    ''' <summary>What was loaded, with LF line ends.</summary>
    Public ReadOnly Property desc() As String
        Get
            Return description
        End Get
    End Property

    ''' <summary>Reads count values of node from address start into vals: vals(0) the output
    ''' code, vals(1) its argument, then the live values. The program does not run here, so all
    ''' are 0.</summary>
    Public Sub getv2(ByVal vals() As Integer, Optional ByVal node As Integer = 1, Optional ByVal start As Integer = 92, Optional ByVal count As Integer = 2)
        If target Is Nothing Then Throw New InvalidOperationException("Not connected")
        Array.Clear(vals, 0, vals.Length)
    End Sub
End Class
