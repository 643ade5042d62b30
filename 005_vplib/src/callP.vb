' A debug panel that paints each string in stackt as a line of black text on white, drawing into a
' back-buffer bitmap first and then copying that bitmap to the screen.
Imports System.Windows.Forms
Imports vpwidget
Imports System.Drawing


Public Class callP
    Inherits DebItem


    Public Sub New()
		MyBase.New()
        ' Together with the empty OnPaintBackground, this skips the separate background erase, so
        ' the bitmap copy is the only drawing.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub



    ''' <summary>
    ''' Only invalidates; the text is drawn in the Paint handler.
    ''' </summary>
    Public Overrides Sub upd()
        Me.Invalidate()
    End Sub

    Private Sub paindd(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            Using g As Graphics = Graphics.FromImage(img)
                With g
                    .Clear(Color.White)

                    ' y starts at 0 and grows by one font height per string, so line k is drawn at
                    ' k times Font.Height.
                    Dim y As Integer
                    'draw the vars....''
                    If stackt.Count > 0 Then
                        For Each stxt As String In stackt
                            .DrawString(stxt, Me.Font, Brushes.Black, 0, y)
                            y += Me.Font.Height
                        Next

                    End If

                End With
            End Using

            e.Graphics.DrawImage(img, 0, 0)

        Catch ex As Exception
            Tracer("Paint Problem to logger window, " & ex.Message, 0)

        End Try

    End Sub

    ''' <summary>
    ''' Starts as a 1x1 bitmap and is replaced on each resize.
    ''' </summary>
    Private img As Image = New Bitmap(1, 1)

    Public Overrides Sub resiz()
        Try
            Dim p As Image = img
            ' The new bitmap is at least 1x1 even for a zero-sized control, and the old one is
            ' disposed only after its replacement exists.
            img = New Bitmap(Math.Max(1, Me.Width), Math.Max(1, Me.Height))
            p.Dispose()
        Catch ex As Exception
            Tracer("Resize Problem to logger window, " & ex.Message, 0)
        End Try
    End Sub


    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

    End Sub

    Private Overloads Sub resiz(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        resiz()
    End Sub


    Private lastcfg As String


End Class
