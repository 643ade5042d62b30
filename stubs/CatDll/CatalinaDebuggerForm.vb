' Stand-in for CatDll.CatalinaDebuggerForm, the debugger of the Catalina C compiler for .catalina
' files (an outside library, tied to Catalina's debug target, that cannot be had here). It is a
' plain stand-in: a Debugger2 that never connects, so every debug action reports failure.
Imports vpwidget

Public Class CatalinaDebuggerForm
    Inherits Debugger2

    ''' <summary>Made for the program's state e and the current compiler c, as the real one is.</summary>
    Public Sub New(ByVal e As ExtData, ByVal c As compilerC)
    End Sub
End Class
