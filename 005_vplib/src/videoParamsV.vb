' Hosts a videoGUI child and ties it to the shared OpenCVBgnd object in extd.obj. Loading from XML
' adds the child, then has the object's loaded GUI, or failing that the new child, apply its
' configuration. Deletion disposes the child and clears loaded, and painting calls upd on the
' child.
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports vpwidget

Public Class videoParamsV
  Inherits winctrlV
  Public myVideoGUI As videoGUI
  Public Sub New()
    MyBase.New(ag.co(1280495778), ag.co(1280496570), ag.co(1280499236))
  End Sub
  Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
    Try
      MyBase._fromXML(elem)
      myVideoGUI = New videoGUI
      addControl(myVideoGUI)
      If extd.obj.ContainsKey(ag.co(1280462983)) Then    ' not null 
        Dim gui As videoGUI = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd).loaded
        ' Prefer the GUI the background object already has loaded; the child just created is used
        ' only when none is.
        If gui Is Nothing Then
          gui = myVideoGUI
        End If

        gui.docfg()

      End If
    Catch vbe As Exception
      vbe = vbe
      ' needed for backward compatibility
    End Try
  End Sub

  Public Overrides Sub _del()
    MyBase._del()
    myVideoGUI.Dispose()
    If extd.obj.ContainsKey(ag.co(1280462983)) Then    ' not null 
      CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd).loaded = Nothing
    End If
  End Sub
  Public Overrides Sub _PaintF(ByVal tgfx As System.Drawing.Graphics)
    myVideoGUI.upd()

  End Sub


End Class
