Public Class elfHandler : Inherits propgccHandler
    ''' <summary>
    ''' Wrapper for a tool to manage GCC-produced dynamic ELF data namespaces.
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(ByVal o As Object)
        MyBase.New(o)
    End Sub

    ''' <summary>
    ''' Left empty so output passed to console is discarded.
    ''' </summary>
    Public Overrides Sub console(ByVal s As String)
    End Sub

End Class
