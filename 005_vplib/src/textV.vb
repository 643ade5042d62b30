' Widget that hosts a texted terminal view: _fromXML creates and initializes it with fontr,
' painting pulls new terminal text through doupd, and _frcfg clears it.
Imports vpwidget
Public Class textV
  Inherits winctrlV
  Dim te As texted


  Sub New()
    MyBase.New(ag.co(1280497811), ag.co(1280496570), ag.co(1280496280))
  End Sub
  Overrides Sub _PaintF(ByVal tgfx As Graphics)
    If te IsNot Nothing Then te.doupd()
  End Sub

  Overrides Sub _fromXML(ByVal elem As xmlelement2)
    te = New texted(fontr)
    te.init()
    addControl(te)
  End Sub

  Overrides Sub _frcfg(ByVal s As Dictionary(Of String, String))
    te.clear(False)
  End Sub
End Class
