''' <summary>
''' One control of an OpenCV layout entry, as getcfg reads it: kind (label, radio, slider,
''' checkbox), name, values, position and an optional extra field.
''' </summary>
Public Class ctrlList
    Public kind, name, values, pos, extra As String

    Public Sub New(ByVal kind As String, ByVal name As String, ByVal values As String, ByVal pos As String, ByVal extra As String)
        Me.kind = kind
        Me.name = name
        Me.values = values
        Me.pos = pos
        Me.extra = extra
    End Sub
End Class
