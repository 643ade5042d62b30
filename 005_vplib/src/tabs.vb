' Defines plain holders for build targets and per-tab editor state, plus three widgets: a tab
' page, a tab control and a two-state switch. The tab control reads its selected index through
' getFunc, paints only that child page and its labels, and on a label click writes the new index
' back through setFunc. The next paint reads that index back to choose the page. The switch either
' cycles through its images or, inside a cBoxesV parent, clears its siblings and sets itself.
' tabdata's unchanged property keeps the save menu item and the tab title marker in step with the
' edit flag.
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports vpwidget
Imports vpwidget.globals

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class targetc
    Public name As String
    Public binout As String
    Public objout As String
    ''' <summary>
    ''' Starts as Nothing, while options starts as an empty list.
    ''' </summary>
    Public dict As Dictionary(Of String, String)
    Public options As New List(Of System.Xml.XmlAttributeCollection)
End Class

Public Class tabdata
    Public mtab As TabPage
    Public txt As String
    Public prj As String = String.Empty
    Public pos As Integer
    Public selstart As Integer
    Public selend As Integer
    Public nodes As TreeNode()
    Public fn As String
    Public nick As String
    Public ext As String
    Public device As String
    Public _unchanged As Boolean
    Public noname As Boolean
    Public bkpt As New List(Of Integer)
    Public sedoc As VPEdit.TextEditor.Document.IDocument
    Public targetl As New List(Of targetc)
    Property unchanged() As Boolean
        Get
            Return _unchanged
        End Get
        Set(ByVal value As Boolean)
            _unchanged = value
            ' An unchanged document leaves nothing to save, so saving is enabled exactly when
            ' value is False.
            mEditor.SaveToolStripMenuItem.Enabled = Not value
            ' The title is nick plus "*" while there are unsaved edits, e.g. nick "main" with
            ' value False shows "main*". The check lets the flag be set before a tab page exists.
            If Me.mtab IsNot Nothing Then mtab.Text = nick & If(value, String.Empty, "*")
        End Set
    End Property
End Class

Public Class tabPageV
    Inherits wc

    Public Sub New()
        MyBase.New("tabPage", "tabPage", String.Empty, True, False)
    End Sub
    Public Overrides Sub _ToScreen(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True)
        ' The page takes its parent's rectangle and scale, so it covers exactly the tab control's
        ' area; parent must be set before this runs.
        scrR = parent.scrR
        scrScale = parent.scrScale
        Try
            dopics()

            ' Scaling by the smaller factor keeps the font's proportions and makes it fit along
            ' both axes.
            fontP = scalefont(fontr, Math.Min(scrScale.X, scrScale.Y))
            If gChild IsNot Nothing Then
                For Each w As wc In gChild
                    If recurse Then w._ToScreen(clip, True)
                Next
            End If
            _updateRect(clip, recurse)
        Catch ex As vpex
            Throw
        Catch ex As Exception
            Throw New wdgtex("wc._ToScreen", Me, ex)
        End Try
    End Sub

End Class


Public Class tabV
    Inherits wc

    Private fontSelP As Font
    Private fontSelR As Font

    Public Sub New()
        MyBase.New("page", "tab", "tabPage", False, False)
    End Sub


    Public Overrides Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        MyBase._updateRect(clip, recurse)
        ' After the base recomputes geometry, the selected-label font is rescaled the same way as
        ' fontP.
        fontSelP = scalefont(fontSelR, Math.Min(scrScale.X, scrScale.Y))
    End Function

    Public Overrides Sub _PaintF(ByVal tgfx As System.Drawing.Graphics)
        gChild(getFunc(vvarp, 1))._PaintImgF(tgfx)
    End Sub

    Public Overrides Sub _toXML(ByVal obj As xmlelement2)
        value2XML(obj, "font", font2str(fontSelR))
        MyBase._toXML(obj)
    End Sub

    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        fontSelR = str2font(DirectCast(elem, System.Xml.XmlElement).GetAttribute("font"))
        MyBase._fromXML(elem)
    End Sub

    Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
        Try
            ' If reading the index or painting that child fails, the error is ignored and the
            ' labels are still drawn.
            value = getFunc(vvarp, 1)
            gChild(value)._Paintimg(tgfx)
        Catch ex As Exception

        End Try
        If nlabels = 0 Then Exit Sub
        ' Label i uses scrP(2i) and scrP(2i+1) as opposite corners and is drawn at their midpoint,
        ' e.g. (10,0) and (50,20) give (30,10). The selected label uses fontSelP.
        For i As Integer = 0 To nlabels
            If i = value Then

                tgfx.DrawString(labels(i), fontSelP, br, (scrP(i * 2 + 1).X + scrP(i * 2).X) \ 2, (scrP(i * 2 + 1).Y + scrP(i * 2).Y) \ 2, align)
            Else
                tgfx.DrawString(labels(i), fontP, br, (scrP(i * 2 + 1).X + scrP(i * 2).X) \ 2, (scrP(i * 2 + 1).Y + scrP(i * 2).Y) \ 2, align)
            End If
        Next
    End Sub

    Public Overrides Function _doMove(ByVal p As Point) As moveres
        ' While editing, the base class's control hit test takes precedence over labels and pages.
        If extd.editing Then
            Dim v As moveres = MyBase._doMoveCtrl(p)
            If v IsNot Nothing Then Return v
        End If

        For i As Integer = 0 To nlabels
            Dim pp As Point = scrP(i * 2)
            Dim s As Size = New Size(scrP(i * 2 + 1).X - scrP(i * 2).X, scrP(i * 2 + 1).Y - scrP(i * 2).Y)
            Dim r As New Rectangle(pp, s)
            If r.Contains(p) Then
                ' The result code is i+1, which keeps 0 for a hit on the control's plain area.
                Return New moveres(Cursors.Hand, Me, i + 1)
            End If
        Next
        Dim mr As moveres
        ' Hits outside the labels are passed to the page currently shown.
        mr = gChild(value)._doMove(p)
        If mr IsNot Nothing Then Return mr

        If Not scrR.Contains(p) Then Return Nothing
        Return New moveres(Cursors.Default, Me, 0)
    End Function

    Public Overrides Sub _doclick(ByVal p As Point)
        For i As Integer = 0 To nlabels
            Dim pp As Point = scrP(i * 2)
            Dim s As Size = New Size(scrP(i * 2 + 1).X - scrP(i * 2).X, scrP(i * 2 + 1).Y - scrP(i * 2).Y)
            Dim r As New Rectangle(pp, s)
            If r.Contains(p) Then
                ' The index is stored as text and read back through getFunc at the next paint.
                setFunc(varp, i.ToString)
            End If
        Next

    End Sub
End Class

Public Class switch2V
    Inherits wc

    Public Sub New()
        MyBase.New("switch2", "switch", "SwitchV", False, False)
    End Sub

    Public Overrides Function getSizes() As System.Drawing.Size()
        Dim s(1) As Size

        ' Both states report the current screen size.
        s(0) = scrR.Size
        s(1) = scrR.Size
        Return s
    End Function

    Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
        Dim v As Object = getFunc(vvarp, 1)
        Dim img As Image
        ' Only 1 selects the second image; any other number, e.g. 5, selects image 0.
        value = If(CInt(v) = 1, 1, 0)
        img = parts(value)
        Try
            tgfx.DrawImage(img, scrR.Location)
        Catch ex As Exception

        End Try
        labelpos(tgfx, name, False)
    End Sub

    Public Overrides Function _doMove(ByVal p As System.Drawing.Point) As moveres
        Dim v As moveres = MyBase._doMove(p)
        If v IsNot Nothing Then Return v
        If Not scrR.Contains(p) Then Return Nothing
        Return New moveres(Cursors.Hand, Me, 1)
    End Function

    Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)
        dobigr()
        ' Inside a cBoxesV the switch acts like a radio button. It zeroes every sibling, sets
        ' itself, gives the parent the value of vali(name) and writes its own name through varp.
        If parent IsNot Nothing AndAlso TypeOf parent Is cBoxesV Then
            For Each w As wc In parent.gChild
                w.value = 0
            Next
            value = 1
            parent.value = vali(name)
            setFunc(varp, name)
        Else
            ' Otherwise it steps through nparts states and wraps, e.g. nparts 2 and value 1 gives
            ' 0.
            value = (value + 1) Mod nparts
            setFunc(varp, value.ToString)
        End If
    End Sub
End Class
