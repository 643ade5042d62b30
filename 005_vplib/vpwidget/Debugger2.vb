''' <summary>
''' The debugger the editor drives (allW.adb): run control, breakpoints and the watch list. A
''' debugger for a language derives from it; the base answers False (nothing done).
''' </summary>
Public MustInherit Class Debugger2
    Public Overridable Function Connected() As Boolean
        Return False
    End Function

    Public Overridable Function DoRun() As Boolean
        Return False
    End Function

    Public Overridable Function DoSingleStep() As Boolean
        Return False
    End Function

    Public Overridable Function DoSingleUndo() As Boolean
        Return False
    End Function

    Public Overridable Function DoStepOut() As Boolean
        Return False
    End Function

    ''' <summary>True when the target halted: line, the call stack lines and the watch list are filled.</summary>
    Public Overridable Function AtBreakpoint(ByRef line As Integer, ByRef l As List(Of String), ByRef wl As DebuggerVars) As Boolean
        Return False
    End Function

    Public Overridable Function DoPause() As Boolean
        Return False
    End Function

    Public Overridable Function DoStepInto() As Boolean
        Return False
    End Function

    Public Overridable Function DoStop() As Boolean
        Return False
    End Function

    ''' <summary>Writes val to the variable name and refreshes wl.</summary>
    Public Overridable Function DoUpdateVar(ByVal name As String, ByVal val As String, ByRef wl As DebuggerVars) As Boolean
        Return False
    End Function

    ''' <summary>The end of a while loop was reached; cont is its condition.</summary>
    Public Overridable Function EndWhile(ByVal cont As Boolean) As Boolean
        Return False
    End Function

    Public Overridable Function GetVar(ByVal name As String, ByRef val As String) As Boolean
        Return False
    End Function

    Public Overridable Function GetVars(ByRef wl As DebuggerVars) As Boolean
        Return False
    End Function

    Public Overridable Sub SyncBreakPoints(ByVal srcIndex As Integer, ByVal lineNume As List(Of Integer))
    End Sub
End Class

''' <summary>The watch list: the variables a debugger reports.</summary>
Public Class DebuggerVars
    Public ll As New List(Of DebuggerVar)

    ''' <summary>Value of the variable name; False (val unchanged) when the list has no such variable.</summary>
    Public Function getval(ByVal name As String, ByRef val As Double) As Boolean
        For Each v As DebuggerVar In ll
            If v.name = name Then
                val = v.val
                Return True
            End If
        Next
        Return False
    End Function
End Class

''' <summary>One watch entry; hub is the memory address (-1 none) and length its size in bytes.</summary>
Public Structure DebuggerVar
    Public name As String
    Public value As String
    Public address As String
    Public hub As Integer
    Public length As Integer
    Public val As Double
End Structure
