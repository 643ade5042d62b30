' Dialog that puts the value of Register.daysleft into Label4; OK closes it with an OK result, and
' Button1 closes it and then hands htm_host to getURL.
Imports vpwidget
Public Class Ng
    Implements hform
    Sub New ()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

            Label4.Text = CStr(Register.daysleft())
    End Sub

    Public Event hclose() Implements hform.hclose
    ''' <summary>
    ''' hclose is raised only after the base form has closed.
    ''' </summary>
    public sub close Implements hform.close
        MyBase.Close
        raiseEvent hclose()
    End Sub
    public Sub load() Implements hform.load
    End Sub
    Private Sub Button2_Click(byVal sender As System.Object, byVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.close()
    End Sub

    Private Sub Button1_Click(byVal sender As System.Object, byVal e As System.EventArgs) Handles Button1.Click
        close
        getURL(htm_host)
    End Sub
    public Sub focus() Implements hform.focus
    End Sub
End Class
