''' <summary>
''' The debugger parts the watch panel works with: the debugger, its watch list and the memory
''' panel.
''' </summary>
Public NotInheritable Class xd
    Public Shared ReadOnly Property theDebugger() As vpwidget.Debugger2
        Get
            Return adb
        End Get
    End Property

    Public Shared ReadOnly Property wl() As vpwidget.DebuggerVars
        Get
            Return a.wl
        End Get
    End Property

    Public Shared ReadOnly Property theMem() As DebItem
        Get
            Return mmem
        End Get
    End Property
End Class
