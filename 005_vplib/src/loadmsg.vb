' Result dialog: OK closes with DialogResult.OK, Link opens its own text through vp.extd.openDos,
' and LinkLabel1 shows the log field's text titled "Log File".
Imports vp = vpwidget.globals

Public Class loadmsg

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Link_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Link.LinkClicked
        vp.extd.openDos(Me.Link.Text)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        vp.extd.viewtext(Me.log, "Log File")
    End Sub

    ''' <summary>
    ''' LinkLabel1 shows whatever this holds when clicked. If callers don't set it, the literal text
    ''' "log" is shown.
    ''' </summary>
    Public log As String = "log"

End Class
