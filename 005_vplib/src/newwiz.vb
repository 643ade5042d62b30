' Builds text from a wizard template when the dialog is confirmed. The template named in the
' language box is read from the application's templates\wizard folder. Each @name@ placeholder is
' replaced with a form value, and marker lines are expanded once per listed variable. The caller
' reads res and fname after an OK result; on any failure res holds the error message instead.
Imports System.Text.RegularExpressions

Public Class newwiz

    ''' <summary>
    ''' Output read by the caller; inside OK_Button_Click a local array of the same name shadows it,
    ''' so Me.res is used there.
    ''' </summary>
    Public res As String = String.Empty
    Public fname As String = String.Empty

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Dim newvars() As String
        Dim detvars() As String
        Dim fc As String = Globals.pcmb(vpwidget.globals.extd.appdir, String.Format("templates\wizard\{0}", lang.Text))
        Dim res() As String
        Dim li As Integer

        Try

            res = System.IO.File.ReadAllLines(fc)

            Dim varstr As String = vars.Text
            Dim vsts() As String = varstr.Split(","c)
            Dim spt As String

            If file.Text = String.Empty Then
                fname = String.Empty
            Else
                fname = Globals.pcmb(vpwidget.globals.extd.dir, file.Text) + "\" + lang.Text

            End If

            ' With variables "a,b,c", spt is a double quote followed by a and ept a double quote
            ' followed by c; a single name makes both equal.
            spt = """" + vsts(0)
            Dim ept As String = """" + vsts(vsts.Length - 1)

            newvars = {file.Text, cmode.Text, cfreq.Text, vars.Text, spt, ept}

            ' Split with no arguments splits on whitespace, giving six names matched by index to
            ' newvars, so both arrays must keep the same order and length.
            detvars = "file mode frequency variables first last".Split()
            Me.res = String.Empty
            Dim q As String


            For Each line As String In res


                ' Placeholders are replaced before the marker test, so a substituted value can
                ' itself form a marker.
                For li = 0 To newvars.Length - 1

                    line = line.Replace("@" + detvars(li) + "@", newvars(li))

                Next

                Dim matz As Match = Regex.Match(line, "{#@a:(\w*)\,x:(\w*)#}")
                If matz.Success Then


                    ' Emits one line per comma-separated variable, each ending with vbCrLF.
                    For Each q In vsts

                        Me.res &= String.Format("{0} a:{1} x:{2} {3} = vbnull{4}", matz.Groups(1).Value, matz.Groups(2).Value, q, matz.Groups(3).Value, vpwidget.globals.vbCrLF)

                    Next

                Else

                    Me.res &= line + vpwidget.globals.vbCrLF


                End If

            Next

        Catch ex As Exception

            ' Any failure leaves its message in res, is shown to the user, and cancels the dialog.
            Me.res = ex.Message
            MessageBox.Show(ex.Message)
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Return

        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub newwiz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Preselects the first language so lang.Text names a template before OK is pressed.
        Me.lang.SelectedIndex = 0

    End Sub
End Class
