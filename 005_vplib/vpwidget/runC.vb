''' <summary>
''' Base of the simulators and robot runners a device hands out (compilerC.getrunner). A runner is
''' connected to a program with its variables, then driven by motor, servo, sound and sensor calls;
''' a runner that lacks an action keeps the base answer (nothing done, False or 0).
''' </summary>
Public Class runC
    ''' <summary>Runner kinds (runC.type).</summary>
    Public Enum propmodes
        propeller = 0
        nxt = 1
        arduino = 2
    End Enum

    ''' <summary>Hardware variants compared with compilerC.hw.</summary>
    Public Class phw
        Public Const demo As String = "Demo"
        Public Const turboprop As String = "TurboProp"
        Public Const tshirt As String = "TShirt"
    End Class

    Public sensors As New List(Of SensorC)
    Public batlevel As Integer
    Public type As Integer
    ''' <summary>Cruise speed used by the motor commands.</summary>
    Public motorcruise As Integer

    ''' <summary>Reports a problem of the runner (o is the object concerned, or Nothing).</summary>
    Public Sub setProblem(ByVal o As Object, ByVal msg As String)
        Tracer(msg, 1)
    End Sub

    Public Sub logm(ByVal s As String)
        Tracer(s, 0)
    End Sub

    Public Overridable Sub close()
    End Sub

    Public Overridable Sub connect(ByVal c As String, ByVal cvar As Dictionary(Of String, String))
    End Sub

    Public Overridable Function getmsturn(ByVal deg As Integer, ByVal sp As Integer) As Integer
        Return 0
    End Function

    Public Overridable Function getval(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
        Return 0
    End Function

    Public Overridable Sub init()
    End Sub

    Public Overridable Function isconnected() As Boolean
        Return False
    End Function

    Public Overridable Function moveturn(ByVal mm As Integer, ByVal turn As Integer) As Boolean
        Return False
    End Function

    Public Overridable Sub paint(ByVal g As Graphics, ByVal f As Font)
    End Sub

    Public Overridable Sub resetsensors()
        sensors.Clear()
    End Sub

    Public Overridable Sub sendInts(ByVal s1() As Integer)
    End Sub

    Public Overridable Sub servo(ByVal id As Integer, ByVal ang As Integer)
    End Sub

    Public Overridable Sub setcolor(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
    End Sub

    Public Overridable Sub setmotor(ByVal ml As Integer, ByVal mr As Integer)
    End Sub

    Public Overridable Sub sound(ByVal freq As Integer, ByVal dur As Integer)
    End Sub

    Public Overridable Function turn(ByVal deg As Integer) As Boolean
        Return False
    End Function

    Public Overridable Sub updatesensors()
    End Sub

    Public Overridable Sub updcruise()
    End Sub
End Class
