Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Windows.Forms
Imports vpwidget.globals
Imports vplib.globals
Imports Microsoft.VisualBasic

Partial Public Class m1
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform

    ''' <summary>
    ''' Routes a clipboard or undo command to the focused control. Returns False only while
    ''' extd.editing is set and gr exists; otherwise True, even when no control took the command.
    ''' </summary>
    Private Function mdproute(ByVal op As Integer) As Boolean
        If extd.editing And gr IsNot Nothing Then Return False
        Dim c As Control = ActiveControl
        ' Walks down the focus chain and stops at an allW or an Editor. A tab control steps into
        ' its selected tab, and a TPage steps into its first child.
        Do While c.Controls.Count > 0
            If TypeOf c Is allW Then Exit Do
            If TypeOf c Is TabControl Then c = CType(c, TabControl).SelectedTab
            If TypeOf c Is Editor Then Exit Do
            If TypeOf c Is vpwidget.ExtData.TPage Then c = c.Controls.Item(0)
            Try
                ' A control that is not a ContainerControl throws here, which ends the walk and
                ' reports the command as handled.
                c = CType(c, ContainerControl).ActiveControl
            Catch
                Return True
            End Try
        Loop
        Dim tb As TextBox = TryCast(c, TextBox)
        If tb IsNot Nothing Then
            Select Case op
                Case 769
                    tb.Copy()
                Case 768
                    tb.Cut()
                Case 772
                    If Not tb.CanUndo Then Exit Select
                    tb.Undo()
                ' A plain TextBox has no redo, so 773 does nothing here. 771 does nothing for
                ' either kind of box.
                Case 773
                Case 770
                    tb.Paste()
                Case 771
            End Select
        Else
            Dim rtb As RichTextBox = TryCast(c, RichTextBox)
            If rtb IsNot Nothing Then
                Select Case op
                    Case 769
                        rtb.Copy()
                    Case 768
                        rtb.Cut()
                    Case 772
                        If Not rtb.CanUndo Then Exit Select
                        rtb.Undo()
                    Case 773
                        If Not rtb.CanRedo Then Exit Select
                        rtb.Redo()
                    Case 770
                        rtb.Paste()
                    Case 771
                End Select
            Else
                Dim ed As Editor = TryCast(c, Editor)
                If ed IsNot Nothing Then
                    ed.doop(op)
                Else
                    Dim aw As allW = TryCast(c, allW)
                    ' An allW passes the command to mEditor rather than handling it itself.
                    If aw IsNot Nothing Then
                        mEditor.doop(op)
                    End If
                End If
            End If
        End If
        Return True
    End Function
    Private Sub doviewroute(ByVal item As String)
        TabControl2.SelectedIndex = 0
        If TabControl2 Is Nothing OrElse TabControl2.TabPages.Count = 0 Then Exit Sub
        CType(TabControl2.TabPages.Item(0).Controls.Item(0), allW).doMenu(item)
    End Sub

    Public Sub poke(ByVal item As String, ByVal valu As String) Implements vpwidget.mform.poke

    End Sub

    Public Function request(ByVal item As String) As String Implements vpwidget.mform.request
        Return String.Empty
    End Function

    Public Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean Implements vpwidget.mform.setv

    End Function

    Private Sub openit(ByVal sender As Object, ByVal e As EventArgs)
        mEditor.open(CType(sender, ToolStripMenuItem).Text)
    End Sub
    Private Sub recordrecent(ByVal sender As Object, ByVal e As EventArgs)
        ' The menu is rebuilt from scratch each time, so entries dropped from cb.recent disappear.
        recentmenu.DropDownItems.Clear()
        ' cb.recent holds entries joined by "||". Blank entries are skipped, and each item's text
        ' is what openit hands to mEditor.open.
        For Each tr As String In vpwidget.globals.split(cb.recent, "||")
            Dim nm As New ToolStripMenuItem(tr, Nothing, AddressOf openit)
            If tr.Trim > "" Then
                recentmenu.DropDownItems.Add(nm)
            End If
        Next
    End Sub
    Public Sub settitle(ByVal t As String) Implements vpwidget.mform.settitle
        Text = t
    End Sub
End Class
