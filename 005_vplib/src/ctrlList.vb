''' <summary>
''' One control of an OpenCV layout entry ("type,name,default,index[,ext]"), as getcfg reads it and
''' videoGUI builds it: its type (text, filepicker, slide, ...), caption, default value, the index
''' of the parameter it sets, and the name of its text box.
''' </summary>
Public Class ctrlList
    Public type, name, def, idx, ext As String

    Public Sub New(ByVal type As String, ByVal name As String, ByVal def As String, ByVal idx As String, ByVal ext As String)
        Me.type = type
        Me.name = name
        Me.def = def
        Me.idx = idx
        Me.ext = ext
    End Sub
End Class
