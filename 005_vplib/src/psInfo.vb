''' <summary>
''' Window whose Button1 simply closes it when clicked.
''' </summary>
Public Class psInfo

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
