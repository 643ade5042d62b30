' Bar gauge filling upward from scrP(1).Y, height proportional to getFunc's value between minV and
' maxV, clamped to the box.
Imports vpwidget
Public Class verticalbarV
  Inherits wc

  Sub New()
    MyBase.New(ag.co(1280483669), ag.co(1280486557), ag.co(1280499236), False, False)
  End Sub
  Overrides Sub _PaintF(ByVal tgfx As Graphics)
    Dim v As Integer = getFunc.Invoke(vvarp, 1)
    Dim p = (v - minV) / (maxV - minV)
    p = Math.Max(Math.Min(p, 1), 0)
    p *= (scrP(1).Y - scrP(0).Y)

    tgfx.FillRectangle(br, scrP(0).X, scrP(1).Y - p, (scrP(1).X - scrP(0).X), p)

  End Sub
End Class
