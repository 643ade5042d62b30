Imports vpwidget

''' <summary>
''' The Raspberry Pi device: chosen by switchdevice under text; it has no compiler of its own.
''' </summary>
Public Class rpiC : Inherits compilerC
    Public Shared text As String = "Raspberry Pi"

    Sub New()
        Me.ext = ".py"
    End Sub
End Class
