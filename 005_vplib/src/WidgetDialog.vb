''' <summary>
''' Lets the user pick a widget type from a grouped list. On load it creates one instance of each
''' type registered in vpwidget.globals.widgetl, then builds one ListView group per distinct group
''' name, then adds one item per widget under its group. The caller sets the public field type
''' before showing the dialog so that entry starts selected, and reads type back afterwards.
''' </summary>
Public Class WidgetDialog
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' If no item is selected, type keeps whatever value the caller set.
        If lv.SelectedItems.Count > 0 Then type = lv.SelectedItems(0).Text
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public type As String
    Private Sub widgetDlg(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim wl As New List(Of vpwidget.wc)
        For Each kp As KeyValuePair(Of String, System.Type) In vpwidget.globals.widgetl
            ' Each registered type is built with no arguments, so it needs a parameterless
            ' constructor.
            Dim w As vpwidget.wc = Activator.CreateInstance(kp.Value)
            wl.Add(w)
        Next
        Dim lvgrp As New Dictionary(Of String, System.Windows.Forms.ListViewGroup)
        For Each w As vpwidget.wc In wl
            If Not lvgrp.ContainsKey(w.group) Then
                Dim lvg As New ListViewGroup(w.group)
                lvgrp(w.group) = lvg
                lv.Groups.Add(lvg)
            End If
        Next
        ' Runs only after every group exists, so the lookup in lvgrp below always finds a group.
        For Each w As vpwidget.wc In wl
            Dim li As New ListViewItem(w.type, lvgrp(w.group))
            lv.Items.Add(li)
            If w.type = type Then 'preselect the caller's type as the default choice
                li.Selected = True
                li.Focused = True
                li.EnsureVisible()
            End If
        Next
    End Sub
End Class
