' Draws a text label. A name without the marker character is drawn as is. A name with it is drawn
' literally after the marker or parsed into a channel index and a selector. The selector picks the
' channel's name with its unit, its current value, or a literal suffix. When the XML gives no
' size, it is measured from the name.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Text.RegularExpressions
Imports vpwidget

Public Class labelV
  Inherits vpwidget.wc
  Public Sub New()
    MyBase.New(co(1280469538), co(1280499256), co(1280499236), False, False)
  End Sub
  Public Overrides sub _fromXML(elem as vpwidget.xmlelement2)
    MyBase._fromXML(elem)
    ' A size from XML wins, and only an empty one is measured from name with fontr.
    if Not relR.size.isempty then exit sub
    Dim msize As SizeF = globalgfx.MeasureString(name, fontr)
    relr.Width = CInt(msize.Width)
    relr.Height = CInt(msize.Height)
  End Sub

  Public Overrides Sub _Paint(ByVal tgfx As Graphics)
    If name is nothing Then exit sub
    If name = string.Empty then exit Sub
    If name.Chars(0) = co(1280462221) then
      ' A lone marker or a doubled one draws the rest literally, so doubling escapes the marker.
      if name.Length = 1 OrElse name.Chars(1) = co(1280462221) then
        tgfx.DrawString(name.Substring(1), fontP, br, scrr.X, scrr.Y, align)
      else
        Dim m As Match = Regex.Match(name, co(1280484317))
        If Not m.Success Then Throw New Exception(co(1280483891) & name)
        Dim i As Integer = vali(m.Groups(1).Value)

        ' Channel numbers at or past numCh draw nothing.
        If i >= d.dat.numCh Then Exit Sub

        Dim ch As extch = d.dat.ch(i)

        Dim evlstringss As String = m.Groups(2).Value
        Dim evlstrings = evlstringss
        Dim dblstr As String

        If evlstrings = co(1280483887) Then
          dblstr = ch.name
          ' The unit is appended only when non-empty.
          If ch.unit > string.Empty Then dblstr &= String.Format(co(1280483871), ch.unit)
        ElseIf evlstrings = co(1280483851) Then
          dblstr = ch.tostr(ch.getdbl)
        Else
          ' Any other suffix is drawn without its first character.
          dblstr = If(evlstringss > String.Empty,
                      evlstringss.Substring(1), String.Empty)
        End If
        tgfx.DrawString(dblstr, fontP, br, scrr.X, scrr.Y, align)
      end if
    else
      tgfx.DrawString(name, fontP, br, scrr.X, scrr.Y, align)
    end if
  End Sub
End Class
