' Stands in for NDde's DdeException: what a failed DDE operation throws.
Public Class DdeException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
