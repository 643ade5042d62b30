''' <summary>
''' Form that copies its icon from mf and closes itself when Escape is pressed.
''' </summary>
Public Class FullScreen
    Sub New()
        InitializeComponent()
        Me.Icon = mf.Icon
    End Sub
    Private Sub FullScreen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
End Class
