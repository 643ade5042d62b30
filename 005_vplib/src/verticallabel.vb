''' <summary>
''' Label that draws its text rotated a quarter turn counterclockwise, reading from bottom to top.
''' Each change to Text or Font remeasures the text and sets Width to the text's height, which holds
''' because AutoSize is off. Painting rotates by -90 degrees and draws at x = -textsize.Width, which
''' places the text inside the control.
''' </summary>
Public Class VerticalLabel
  Inherits Label

  Public Sub New()
    Me.AutoSize = False
  End Sub
  Dim textsize As Size

  Private Sub PrepSizing(ByVal tx As String)
    textsize = TextRenderer.MeasureText(tx, Me.Font)
    Me.Width = textsize.Height
  End Sub

  Public Overrides Property Text() As String
    Get
      Return MyBase.Text
    End Get
    Set(ByVal value As String)
      MyBase.Text = value
      PrepSizing(value)
    End Set
  End Property

  Public Overrides Property Font() As Font
    Get
      Return MyBase.Font
    End Get
    Set(ByVal value As Font)
      MyBase.Font = value
      PrepSizing(Me.Text)
    End Set
  End Property

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    Dim sb = New SolidBrush(Me.ForeColor)
    e.Graphics.RotateTransform(-90.0F)
    e.Graphics.DrawString(Me.Text, Me.Font, sb, -textsize.Width, 0)
    sb.Dispose()
  End Sub

End Class
