' Shows a value as a fixed drop-down list: _fromXML creates it and sends selection changes to
' doEdit, _layout refills it from labels, and _Paint selects the entry that matches the current
' value.
Imports System.Windows.Forms
Imports System.Drawing
Public Class comboboxV
    Inherits winctrlV
    Public Sub New()
        MyBase.New(ag.co(1280491102), ag.co(1280496570), ag.co(1280491154))
    End Sub
    Public Overrides Sub _fromXML(elem As vpwidget.xmlelement2)
        Dim b As New ComboBox
        b.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler b.SelectedIndexChanged, AddressOf doEdit
        addControl(b)
    End Sub
    Public Overrides Sub _layout()
        With CType(ctrl, ComboBox)
            .Items.Clear()
            .Items.AddRange(labels)
        End With
    End Sub
    Public Overrides Sub _Paint(tgfx As Graphics)
        labelpos(tgfx, name, False)
        ' While the list has focus, the current selection is left alone.
        If ctrl.Focused Then Return
        Dim c As Double = getFunc(vvarp, 2)
        If nlabels > 0 Then
            Dim j As Integer
            noreact = True
            c *= 0.9
            With CType(ctrl, ComboBox)
                ' Picks the first index whose labv exceeds the value scaled by 0.9, or the last
                ' index if none does; with labv 1,2,3 and value 2.5, 2.25 passes indexes 0 and 1
                ' and j ends at 2.
                For j = 0 To .Items.Count - 2
                    If c < labv(j) Then Exit For
                Next
                CType(ctrl, ComboBox).SelectedIndex = j
                noreact = False
            End With
        End If
    End Sub
End Class
