''' <summary>
''' A panel that holds one pane and scrolls it (the layout's scroll="auto").
''' </summary>
Public Class Scroller
    Inherits Panel

    Public Sub New(ByVal c As Control)
        Controls.Add(c)
    End Sub
End Class
