' Provides a terminal debug panel that hosts a texted filling it, and a textbox widget that shows
' a value and edits it through a temporary Windows Forms TextBox. The terminal's upd only
' invalidates it, and the resulting Paint asks the editor to update. The textbox paints the text
' from getvs. On a click it opens a borderless TextBox over its rectangle, and when focus leaves
' it removes that box and passes any non-empty text to setFunc.
Imports vpwidget
Imports System.Drawing
Imports System.Windows.Forms

Public Class terminalP
    Inherits DebItem
    Private ta As texted
    Public Sub New(ByVal f As Font)
        ta = New texted(f)
        ta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ta.Dock = System.Windows.Forms.DockStyle.Fill
        ta.init()
        Controls.Add(ta)
        Name = "terminal"
    End Sub
    Public Overrides Sub upd()
        Invalidate()
    End Sub
    Private Sub _paint(ByVal b As Object, ByVal c As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim tgfx As Graphics = c.Graphics
        If ta IsNot Nothing Then ta.doupd()
    End Sub
    Public Overrides Sub newfw()
        ta.clear(True)
    End Sub
End Class

Public Class textboxV
    Inherits winctrlV

    ' The text of a box bound to nothing (no selector): what was last typed into it.
    Dim owntext As String = String.Empty
    Public Sub New()
        MyBase.New("textbox", "textbox", "textboxV")
        ' These defaults ignore their selector arguments and read or write owntext.
        getFunc = Function(v, md) owntext
        setFunc = Function(v, s)
                      owntext = s
                      Return True
                  End Function
    End Sub

    Public Overrides Function _doMove(ByVal p As System.Drawing.Point) As moveres
        Dim v As moveres = MyBase._doMove(p)
        If v IsNot Nothing Then Return v
        If Not scrR.Contains(p) Then Return Nothing
        Return New moveres(Cursors.IBeam, Me, 1)
    End Function

    Dim tb As TextBox
    Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)
        tb = New TextBox()
        ' The edit is committed when focus leaves the box.
        AddHandler tb.Leave, AddressOf doEdit2
        tb.BorderStyle = Windows.Forms.BorderStyle.None
        tb.BackColor = bgndcol
        tb.Text = getvs()
        ' scrR is shrunk and shifted only while addControl runs, so the box sits 5 px right and 2
        ' px down and is 20 px narrower. It is then restored, leaving the widget's geometry
        ' unchanged.
        scrR.Width -= 20
        scrR.X += 5
        scrR.Y += 2
        addControl(tb)
        scrR.X -= 5
        scrR.Y -= 2
        scrR.Width += 20
        tb.Focus()
    End Sub

    Function doEdit2(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        Try
            Dim s As String = tb.Text
            ' The Contains check commits each box once. Any exception, such as a box with no
            ' Parent, falls through and yields False.
            If tb.Parent.Controls.Contains(tb) Then
                tb.Parent.Controls.Remove(tb)
                extd.bigr = True
                ' Empty text never reaches setFunc and returns False.
                If s > String.Empty AndAlso setFunc(varp, s) Then Return True
                Return False
            End If
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Overridden with an empty body, so neither this widget nor the base reads anything from XML.
    ''' </summary>
    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
    End Sub

    Public Function getvs() As String
        ' With vvarp 2 and extd.mode 1, the value is fetched as a Double and formatted by
        ' extd.sciString; otherwise it is fetched with argument 3 as text.
        If vvarp = 2 AndAlso extd.mode = 1 Then
            Dim f As Double = getFunc(vvarp, 2)
            Return extd.sciString(f, "====###", 4)
        Else
            Return getFunc(vvarp, 3)
        End If
    End Function
    Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
        Dim s As String = getvs()
        ' The text uses the same 5 px and 2 px offset as the edit box, so it does not jump when
        ' editing starts.
        tgfx.DrawString(s, fontP, br, scrR.X + 5, scrR.Y + 2)
    End Sub

End Class
