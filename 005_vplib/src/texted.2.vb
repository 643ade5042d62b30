Partial Public Class texted
    Public Sub New(ByVal f As Font)
        If f IsNot Nothing Then Font = f
    End Sub
End Class
