''' <summary>
''' The scope's time scroller widget; while the mouse is on its part 1, the trigger is shown.
''' </summary>
Public Class scrollerV
    Inherits vpwidget.wc

    Public Sub New()
        MyBase.New("scroller", "scroller", String.Empty, False, False)
    End Sub
End Class
