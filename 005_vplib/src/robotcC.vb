Imports vpwidget

''' <summary>
''' The RobotC device: chosen by switchdevice under text; it has no compiler of its own.
''' </summary>
Public Class robotcC : Inherits compilerC
    Public Shared text As String = "RobotC"

    Sub New()
        Me.ext = ".c"
    End Sub
End Class
