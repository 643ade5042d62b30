Imports vpwidget

Partial Public Class WidgetBgnd
    ''' <summary>
    ''' The context menu of edit mode.
    ''' </summary>
    Public ReadOnly Property cmenu() As ContextMenuStrip
        Get
            Return rightclick
        End Get
    End Property

    ''' <summary>
    ''' Fits the widgets to a surface of size s (extd.scrr) and, with redraw, has all of them
    ''' painted again.
    ''' </summary>
    Public Shared Sub resizeP(ByVal s As Size, ByVal redraw As Boolean)
        extd.scrr = New Rectangle(Point.Empty, s)
        If widgets IsNot Nothing Then widgets._ToScreen(extd.scrr, True)
        If redraw Then extd.bigr = True
    End Sub

    ''' <summary>
    ''' Builds the widget tree of a screen document: the root element is the root widget and the
    ''' elements below it its children. A screen file's root "vp" is the screen's image widget (imageV),
    ''' which the widget library and the tab caption read the screen from; it keeps "vp" as its key, so save
    ''' writes the root back under the name read here.
    ''' </summary>
    Public Sub loadwidget(ByVal doc As xmldocument2)
        Dim root As xmlelement2 = DirectCast(doc.DocumentElement, xmlelement2)
        widgets = If(root.Name = "vp", New imageV With {.type = root.Name}, newvisc(Nothing, root.Name))
        widgets.fromXML(root, Nothing, Nothing, True)
    End Sub
End Class
