''' <summary>
''' A licence registration dialog: the constructor fills the notice from Register's about text and
''' picks the days label text by the extd mode. Registering stores the trimmed code and email in
''' getset's settings, saves them, then rgstrcheck asks Register.amIregistered for the outcome.
''' Closing goes through close, which closes the form and then raises hclose.
''' </summary>
Public Class Reg
    Implements vpwidget.hform

    ''' <summary>
    ''' The caller's text r appears only in mode 2, above a fixed second line.
    ''' </summary>
    Public Sub New(Optional ByVal r As String = "")
        InitializeComponent()

        Me.notice.Text = Register.rgstrgetAbout()

        If Me.notice.Text.StartsWith(ag.co(1280456141)) = True Then
            Me.Cancel_Button.Text = ag.co(1280475101)
        End If

        If vpwidget.globals.extd.mode = 2 Then
            Me.daysL.Text = r + vpwidget.globals.vbCrLF + ag.co(1280455740)

        Else
            Me.notice.Visible = False

            Me.daysL.Text = ag.co(1280455891)

            Me.daysL.Text = ag.co(1280455474)
        End If
    End Sub

    Public Event hclose() Implements vpwidget.hform.hclose
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        ' hclose is raised after the base close, so listeners see the form already closed.
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
    End Sub

    Private Sub regNow(ByVal b As Object, ByVal c As EventArgs)
        rB_Click(Nothing, Nothing)
        Me.close()
    End Sub

    Private Sub canc_B(ByVal b As Object, ByVal c As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.close()
    End Sub

    Private Sub rglink(ByVal b As Object, ByVal c As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles regL.LinkClicked
        Globals.getURL(ag.co(1280452887))
    End Sub

    Private Sub rB_Click(ByVal b As Object, ByVal c As EventArgs) Handles regB.Click
        getset().codeReg = Me.codeT.Text.Trim
        getset().emailReg = Me.emailT.Text.Trim
        ' This guard keeps Chars(0) from throwing on an empty code; it tests the untrimmed text.
        If Me.codeT.Text.Length > 0 Then
            If Me.codeT.Text.ToLower.Chars(0) = ag.co(1280455965) Then
                vpwidget.globals.extd.msg(String.Format(ag.co(1280455941), vpwidget.globals.extd.weburl), ag.co(1280470877))
            End If
        End If

        ' Save runs whether or not the message above was shown, so the entered values persist
        ' either way.
        getset().Save()

        Me.rgstrcheck()
    End Sub

    Private Sub regrs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles regrs.Click
        getset().codeReg = ag.co(1280456116)
        getset().emailReg = ag.co(1280456116)
        getset().Save()
        Dim cf As String

        Register.amIregistered(cf)
    End Sub

    ''' <summary>
    ''' It is Shared, so the saved email can be read without an open dialog.
    ''' </summary>
    Public Shared Function getname() As String
        Return getset().emailReg
    End Function

    Private Sub rgstrcheck()
        Dim cfm As String

        If Register.amIregistered(cfm) = True Then
            Me.confL.Text = ag.co(1280456101)
            ' Refresh repaints now, because the Sleep below blocks the UI thread and the status
            ' text would otherwise not show.
            Me.Refresh()

            System.Threading.Thread.Sleep(500)

            Me.close()

        Else
            Me.confL.Text = ag.co(1280456184)

            Me.Refresh()

            System.Threading.Thread.Sleep(500)
        End If
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus
    End Sub
End Class
