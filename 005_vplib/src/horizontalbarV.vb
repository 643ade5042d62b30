' Paints a left-anchored bar filled in proportion to where a read value falls between minV and
' maxV.
Imports System.Drawing

Public Class horizontalbarV
  Inherits vpwidget.wc
  Public Sub New()
    MyBase.New(co(1280483659), co(1280486557), co(1280499236), False, False)
  End Sub
  Overrides Sub _PaintF(ByVal tgfx As Graphics)
    Dim v As Integer
    Dim ratio As Single

    v = ctype(getFunc.Invoke(vvarp, 1), Integer)
    ratio = CType((v - minV) / (maxV - minV), Single)
    ' Clamps the ratio to 0..1 and scales it to pixels, so 0.25 of a 200-wide span gives 50.
    ratio = Math.max(Math.min(ratio,1.0F),0.0F) * (scrP(1).x - scrP(0).x)

    tgfx.FillRectangle(br, scrP(0).X, scrP(0).Y, ratio, scrP(1).Y - scrP(0).Y)
  End Sub
End Class
