' Hosts a WinForms control inside a vpwidget widget. addControl adopts the control, parents it to
' Globals.gr and hooks its Click event. Each _updateRect then re-centres and resizes the control
' within scrR and refreshes the name and labels from a linked graph channel. doEdit is the handler
' that turns the control's value into a string passed to setFunc for varp, followed by a property
' update. _del undoes addControl.
Imports System.Drawing
Imports System.Windows.Forms
Public Class winctrlV : Inherits vpwidget.wc
    Public ctrl As Control
    ''' <summary>
    ''' With the noreact flag set, value changes caused by display updates do not call setFunc
    ''' again. Any exception is traced with the widget type and not rethrown.
    ''' </summary>
    Public Sub doEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        If noreact Then Return 'avoid event loop!
        Try
            Select Case type
                Case "Set Function"
                    setFunc.Invoke(varp, "")
                Case "Text Box"
                    Dim t As TextBox = sender
                    ' An empty text box sends nothing.
                    If t.Text > String.Empty Then
                        setFunc.Invoke(varp, t.Text)
                    End If
                Case "checkbox"
                    ' VB converts True to -1 and False to 0, so those strings are what setFunc
                    ' receives.
                    setFunc.Invoke(varp, CDbl(CType(sender, CheckBox).Checked).ToString())
                Case "Scroll Bar"
                    ' The value is mapped linearly, d = Value * range + minV. For example, minV 0,
                    ' maxV 10 gives range 0.01, and Value 500 sends "5".
                    Dim d As Double = CType(sender, ScrollBar).Value
                    d *= range
                    d += minV
                    setFunc.Invoke(varp, d.ToString())
                Case "Combo Box"
                    Dim i As Integer = CType(sender, ComboBox).SelectedIndex
                    ' labv is indexed with the combo's selected position, so it must line up with
                    ' labels.
                    Dim d As Double = labv(i)
                    setFunc.Invoke(varp, d.ToString())
            End Select
            Globals.vlib.updateProp()
        Catch ex As Exception
            vpwidget.globals.Tracer("doEdit failed:" & type, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Stays 1 until _updateRect recomputes it for a scroll bar.
    ''' </summary>
    Public range As Double = 1
    Public noreact As Boolean 'use to update display only no command
    Public Overrides Sub _del()
        If Not ctrl Is Nothing Then
            ctrl.Parent = Nothing
            RemoveHandler ctrl.Click, AddressOf winctrlV_Click
            ctrl.Dispose()
        End If
        MyBase._del()
        ctrl = Nothing
    End Sub
    ''' <summary>
    ''' The control fills the middle 70% of the width and 60% of the height. For example, scrR
    ''' 100x50 gives size 70x30, placed 15 right and 10 down from scrR's corner.
    ''' </summary>
    Public Overrides Function _updateRect(clip As Rectangle, Optional recurse As Boolean = True) As Boolean
        If ctrl Is Nothing Then Return False 'first time _updaterect
        Dim _inrange As Boolean
        Dim h As Integer = Math.Abs(scrR.Height)
        Dim yoffs As Integer = h * 0.6
        Dim w As Integer = Math.Abs(scrR.Width)
        Dim xoffs As Integer = w * 0.7
        h = (h - yoffs) \ 2
        w = (w - xoffs) \ 2
        ctrl.Size = New Size(xoffs, yoffs)
        ctrl.Location = New Point(scrR.X + w, scrR.Y + h)
        ctrl.Visible = ((ctrl.Top + 5) >= clip.Top) And (ctrl.Bottom <= clip.Bottom)
        ctrl.Visible = True
        ' A linked channel index past numch clears the name.
        If graphVar > -1 And vpwidget.globals.extd.mode <> 1 Then
            If graphVar < mygraph.numch Then
                name = mygraph.ch(graphVar).ext.name
                parselabel(mygraph.ch(graphVar).cntPdiv)
            Else
                name = String.Empty
            End If
        End If
        Select Case type
            Case "Text Box"
                Dim t As TextBox = ctrl
                t.Font = fontP
            Case "Combo Box"
                Dim t As ComboBox = ctrl
                t.Font = fontP
                If Not labels Is Nothing Then
                    t.Items.Clear()
                    t.Items.AddRange(labels)
                End If
            Case "Scroll Bar"
                ' A scroll bar keeps its top on scrR.Y instead of the centred offset.
                ctrl.Top = scrR.Y
                range = (maxV - minV) / 1000
        End Select
        ctrl.Refresh()
        MyBase._updateRect(clip, recurse)
        Return _inrange
    End Function
    Public Sub addControl(ByVal c As Control)
        ctrl = c
        ctrl.TabStop = False
        ' This first size is replaced by the centred size on the next _updateRect.
        ctrl.Size = New Size(Math.Abs(scrR.Width + vpwidget.globals.clicksz.Width), Math.Abs(scrR.Height + vpwidget.globals.clicksz.Height))
        ctrl.Location = scrR.Location
        ctrl.Font = fontP
        ctrl.ForeColor = colorP 'base highlights will set this
        ctrl.Parent = Globals.gr
        ctrl.Refresh()
        AddHandler ctrl.Click, AddressOf winctrlV_Click
    End Sub

    Private Sub winctrlV_Click(ByVal s As Object, ByVal e As System.EventArgs)
        ctrl.Refresh()
    End Sub

    Public Sub New(ByVal _type As String, ByVal _group As String, Optional ByVal _myact As String = "Click to ")
        MyBase.New(_type, _group, _myact, False, False)
    End Sub
    ''' <summary>
    ''' This is the constructor WidgetDialog's Activator.CreateInstance uses.
    ''' </summary>
    Public Sub New() 'empty one
        MyBase.New("Widget Dialog", "Selector", String.Empty, True, False)
    End Sub
End Class
