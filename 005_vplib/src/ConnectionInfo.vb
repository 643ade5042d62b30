Imports vpwidget

''' <summary>
''' Shows the connection to the device: device, port, speed and whether it is connected.
''' </summary>
Public Class ConnectionInfo
    Inherits Form

    Public Sub New()
        Text = "Connection"
        ClientSize = New Size(360, 180)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Dim info As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Text = describe()}
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Controls.Add(info)
        Controls.Add(ok)
        AcceptButton = ok
    End Sub

    Private Shared Function describe() As String
        If d Is Nothing Then Return "No device"
        Dim l As New List(Of String)
        l.Add("Device: " & d.name)
        If d.portd IsNot Nothing Then l.Add(String.Format("Port: {0} {1}", d.portd.port, d.portd.description))
        l.Add("Connected: " & If(d.connected, "yes", "no"))
        If d.actualbaud > 0 Then l.Add("Baud: " & d.actualbaud)
        If d.connectstr > String.Empty Then l.Add(d.connectstr)
        Return String.Join(vbCrLf, l)
    End Function
End Class
