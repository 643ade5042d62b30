''' <summary>
''' The detailed error dialog of errmsg: the formatted message, the help link, the trace behind
''' Details, and Continue or Abort (Abort closes the main window).
''' </summary>
Public Class ErrMsg
    Inherits Form

    Private ReadOnly body As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BorderStyle = BorderStyle.None}
    Private ReadOnly lnk As New LinkLabel With {.Dock = DockStyle.Bottom, .AutoSize = False, .Height = 20}
    Private ReadOnly trace As New TextBox With {.Dock = DockStyle.Bottom, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Height = 120, .Visible = False}
    Private ReadOnly buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}

    Public Sub New()
        Text = "Error"
        ClientSize = New Size(460, 300)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        Dim cont As New Button With {.Text = "Continue", .DialogResult = DialogResult.OK}
        Dim abort As New Button With {.Text = "Abort", .DialogResult = DialogResult.Abort}
        Dim details As New Button With {.Text = "Details"}
        AddHandler details.Click, Sub() trace.Visible = Not trace.Visible
        AddHandler lnk.LinkClicked, Sub() vpwidget.globals.extd.openDos(lnk.Text)
        buttons.Controls.AddRange(New Control() {cont, abort, details})
        Controls.AddRange(New Control() {body, lnk, trace, buttons})
        AcceptButton = cont
    End Sub

    Public Sub upd(ByVal lb As Label, ByVal lnk As LinkLabel, ByVal body As RichTextBox, ByVal traceback As String)
        Me.body.Rtf = body.Rtf
        Me.lnk.Text = lnk.Text
        Me.lnk.Visible = lnk.Visible
        trace.Text = traceback
    End Sub
End Class
