Imports vpwidget

Public Class PropDial
    Public Sub New(ByVal nam As String, ByVal types As String)
        MyBase.New()
        InitializeComponent()
        ' The name, types and its config list are set on p here, before Load adds it to the form.
        p.types = types
        p.nam = nam
        p.cfg = d.cfg.get_cfglist(nam)
    End Sub

    Private Sub Dial_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Controls.Add(p)
        ' Fits the rows plus one, capped at 300. For example, 5 rows and font height 13 give 30 +
        ' 6 * 23 = 168.
        Height = 30 + Math.Min(300, (p.dg.RowCount + 1) * (p.dg.Font.Height + 10))
        ' Docking after the height is set lets p fill the final size.
        p.Dock = DockStyle.Fill
    End Sub
  
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A ShowDialog caller gets OK only through this button; closing the window any other way
        ' returns Cancel.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
