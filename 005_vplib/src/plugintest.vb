' A form that creates one allW instance when constructed; its Load handler is empty.
Imports vplib.allW

Public Class plugintest

    Private ate As allW

    Public Sub New()
        InitializeComponent()

        ate = New allW()
    End Sub

    Private Sub alltBmain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


End Class
