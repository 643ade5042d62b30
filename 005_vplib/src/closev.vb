' When loaded from XML, builds one button whose clicks run doEdit and hands it to the base class
' through addControl.
Imports System.Windows.Forms
Public Class closeV
    Inherits winctrlV
    Public Sub New()
        MyBase.New(ag.co(1280491228), ag.co(1280496570), ag.co(1280499236))
    End Sub
    Public Overrides Sub _fromXML(elem As vpwidget.xmlelement2)
        Dim b As New Button
        b.Text = ag.co(1280472815)
        AddHandler b.Click, AddressOf doEdit
        addControl(b)
    End Sub
End Class
