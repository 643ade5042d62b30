Imports System.Windows.Forms
Imports vpwidget
''' <summary>
''' Draws nothing itself and asks each child to paint. With no children it paints nothing.
''' </summary>
Public Class cBoxesV
    Inherits wc

    Sub New()
        MyBase.New("cBoxes", "", "", False, False)
    End Sub


    Overrides Sub _Paint(ByVal tgfx As Graphics)
        If gChild IsNot Nothing Then
            For Each twc As wc In gChild
                twc._Paintimg(tgfx)
            Next
        End If
    End Sub


End Class

Public Class checkboxV
    Inherits winctrlV

    Public Sub New()
        MyBase.New("checkbox", "", "")
    End Sub

    Public Overrides Sub _Paint(ByVal tgfx As Graphics)


        Dim cb As CheckBox = CType(Me.ctrl, CheckBox)
        ' The box is set from the bound value on every paint; noreact keeps the CheckStateChanged
        ' this raises from sending it back.
        noreact = True
        cb.Checked = CBool(getFunc.Invoke(vvarp, 0))
        noreact = False
    End Sub

    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        Dim w As New CheckBox
        AddHandler w.CheckStateChanged, AddressOf Me.doEdit
        w.BackColor = Color.Transparent

        addControl(w)
    End Sub
End Class
