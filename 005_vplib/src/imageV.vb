''' <summary>
''' Widget type whose only code hands fixed settings to the base constructor.
''' </summary>
Public Class imageV
  Inherits vpwidget.wc
  Public Sub New()
    MyBase.New(co(1280485677), co(1280484257), String.Empty, True, False)
  End Sub
End Class
