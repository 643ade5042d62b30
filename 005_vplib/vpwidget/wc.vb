Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Base of every on-screen widget ("view"). A widget has a layout rectangle and reference points
''' read from its XML element (relR, relP; relR relative to the parent's rectangle, relP relative to
''' the widget's own corner), which _ToScreen scales into screen pixels (scrR, scrP). Widgets form a
''' tree (parent, gChild). A widget shows and changes a value through getFunc/setFunc bound to the
''' variables vvarp/varp. Painting has a static layer (_Paintimg, which calls _Paint) and a dynamic
''' layer (_PaintImgF, which calls _PaintF). In edit mode (extd.editing) the hit-test gives the
''' edit codes below, which WidgetBgnd turns into moving, sizing or moving one point.
''' </summary>
Public MustInherit Class wc
    ''' <summary>Edit code: size the widget (its bottom right corner).</summary>
    Public Const mdSize As Integer = -16385
    ''' <summary>Edit code: the widget is hit but nothing is dragged (the root's background).</summary>
    Public Const mdNone As Integer = -16386
    ''' <summary>Edit code: move the widget.</summary>
    Public Const mdMove As Integer = -16389
    ''' <summary>Edit code of point 0; point i has mdPoint - i.</summary>
    Public Const mdPoint As Integer = -16390
    ''' <summary>Half size in pixels of the edit handles.</summary>
    Public Const handle As Integer = 4

    ''' <summary>Type key (registry key in widgetl and XML element name).</summary>
    Public type As String
    ''' <summary>Group shown in the widget dialog.</summary>
    Public group As String
    ''' <summary>Action/icon text.</summary>
    Public myact As String
    ''' <summary>Other widgets may be placed inside this one (findcontainer).</summary>
    Public iscontainer As Boolean
    ''' <summary>The widget draws a graph model; fromXML gives it its own graphV when none is passed.</summary>
    Public isgraph As Boolean

    Public name As String = String.Empty
    Public parent As wc
    Public gChild As New List(Of wc)

    Public relR As Rectangle
    Public relP As PointF() = New PointF() {}
    Public npts As Integer
    Public ptsStr As String = String.Empty
    ''' <summary>The point text relP was last taken from (recalc reads ptsStr again only when it differs).</summary>
    Private ptsRead As String = String.Empty
    Public scrR As Rectangle
    Public scrP As Point() = New Point() {}
    Public scrScale As New PointF(1, 1)
    ''' <summary>The clip of the last layout, used when the widget lays itself out again (recalc).</summary>
    Public lastclip As Rectangle

    Public fontr As Font
    Public fontP As Font
    Public colorP As Color = Color.Black
    Public color2 As Color = Color.Gray
    Public bgndcol As Color = Color.White
    Public br As Brush = Brushes.Black
    Public align As New StringFormat
    Public aspect As Boolean
    Public bgndfn As String = String.Empty
    Public bgnd As Image
    Public parts As Image() = New Image() {}
    Public partsfn As String() = New String() {}
    Public nParts As Integer

    Public mygraph As graphV
    Public myplot As Object
    Public graphVar As Integer = -1

    Public labelstr As String = String.Empty
    Public labels As String() = New String() {}
    Public labv As Double() = New Double() {}
    ''' <summary>Index of the last label (labels.Length - 1; 0 when there are none).</summary>
    Public nlabels As Integer

    Public value As Integer
    Public varname As String = String.Empty
    Public varp As Integer = -1
    Public vvarp As Integer = -1
    Public getFunc As doGet
    Public setFunc As doSet
    Public minV As Single = 0
    Public maxV As Single = 100
    ''' <summary>Child elements a widget keeps as templates (written back instead of its children).</summary>
    Public templatexml As String
    Public cfg As String()

    ''' <summary>Named get/set pairs registered by widgets (addFunc); a widget whose varname is such a name is bound to it.</summary>
    Public Shared funcs As New Dictionary(Of String, funcEntry)(StringComparer.OrdinalIgnoreCase)
    Public Class funcEntry
        Public name As String
        Public label As String
        Public g As doGet
        Public s As doSet
    End Class

    ''' <summary>Parameterless path: a widget of no particular type.</summary>
    Protected Sub New()
        Me.New(String.Empty, String.Empty, String.Empty, False, False)
    End Sub
    ''' <summary>
    ''' type = registry key and XML name, group = widget dialog group, myact = action text;
    ''' container: other widgets may be put inside; graph: the widget shows a graph model.
    ''' </summary>
    Public Sub New(ByVal type As String, ByVal group As String, ByVal myact As String, ByVal container As Boolean, ByVal graph As Boolean)
        Me.type = type
        Me.group = group
        Me.myact = myact
        iscontainer = container
        isgraph = graph
        fontr = SystemFonts.DefaultFont
        fontP = fontr
    End Sub
    ''' <summary>
    ''' The same from string-table ids; the ids are kept as their digits (vpwidget has no string
    ''' table), so each widget type still gets a distinct key.
    ''' </summary>
    Public Sub New(ByVal typeId As Integer, ByVal groupId As Integer, ByVal actId As Integer, ByVal container As Boolean, ByVal graph As Boolean)
        Me.New(typeId.ToString, groupId.ToString, actId.ToString, container, graph)
    End Sub

#Region "tree"
    Public Sub addchild(ByVal w As wc)
        If gChild Is Nothing Then gChild = New List(Of wc)
        w.parent = Me
        gChild.Add(w)
    End Sub

    ''' <summary>Removes the widget: its children first, then its images.</summary>
    Public Overridable Sub _del()
        If gChild IsNot Nothing Then
            For Each w As wc In gChild.ToArray
                w._del()
            Next
            gChild.Clear()
        End If
        If mygraph IsNot Nothing Then mygraph.viewl.Remove(Me)
        parts = New Image() {}
        bgnd = Nothing
        getFunc = Nothing
        setFunc = Nothing
    End Sub

    ''' <summary>Collects the containers whose rectangle holds p, outermost first.</summary>
    Public Sub findcontainer(ByVal l As List(Of wc), ByVal p As Point)
        If iscontainer AndAlso scrR.Contains(p) Then l.Add(Me)
        If gChild Is Nothing Then Return
        For Each w As wc In gChild
            w.findcontainer(l, p)
        Next
    End Sub
#End Region

#Region "layout"
    ''' <summary>Top left corner the layout coordinates of this widget count from.</summary>
    Protected Function origin() As Point
        If parent Is Nothing Then Return lastclip.Location
        Return parent.scrR.Location
    End Function

    ''' <summary>
    ''' Lays the widget out within clip: the root takes its scale from clip and its own layout size
    ''' (one scale for both axes when aspect is set), the others take the parent's.
    ''' </summary>
    Public Overridable Sub _ToScreen(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True)
        Try
            lastclip = clip
            If parent Is Nothing Then
                If relR.Width > 0 AndAlso relR.Height > 0 Then
                    scrScale = New PointF(CSng(clip.Width / relR.Width), CSng(clip.Height / relR.Height))
                    If aspect Then
                        Dim s As Single = Math.Min(scrScale.X, scrScale.Y)
                        scrScale = New PointF(s, s)
                    End If
                Else
                    scrScale = New PointF(1, 1)
                End If
            Else
                scrScale = parent.scrScale
            End If
            If parent Is Nothing AndAlso relR.Size.IsEmpty Then
                scrR = clip
            Else
                Dim o As Point = origin()
                scrR = New Rectangle(o.X + CInt(relR.X * scrScale.X), o.Y + CInt(relR.Y * scrScale.Y),
                                     CInt(relR.Width * scrScale.X), CInt(relR.Height * scrScale.Y))
            End If
            fontP = scalefont(fontr, Math.Min(scrScale.X, scrScale.Y))
            br = New SolidBrush(colorP)
            dopics()
            ' Points first: widgets that size themselves in _updateRect without the base draw from them.
            dopoints()
            _updateRect(clip, recurse)
            If recurse AndAlso gChild IsNot Nothing Then
                For Each w As wc In gChild
                    w._ToScreen(clip, True)
                Next
            End If
        Catch ex As vpex
            Throw
        Catch ex As Exception
            Throw New wdgtex("wc._ToScreen", Me, ex)
        End Try
    End Sub

    ''' <summary>Updates what follows from the screen rectangle (the points); True when the widget lies in clip.</summary>
    Public Overridable Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        dopoints()
        Return clip.IntersectsWith(scrR)
    End Function

    ''' <summary>Hook for widgets that arrange hosted controls after layout.</summary>
    Public Overridable Sub _layout()
    End Sub

    ''' <summary>Screen points from the layout points: relative to the widget's corner, scaled.</summary>
    Public Sub dopoints()
        If relP Is Nothing Then relP = New PointF() {}
        npts = relP.Length
        If scrP Is Nothing OrElse scrP.Length <> npts Then ReDim scrP(npts - 1)
        For i As Integer = 0 To npts - 1
            scrP(i) = New Point(scrR.X + CInt(relP(i).X * scrScale.X), scrR.Y + CInt(relP(i).Y * scrScale.Y))
        Next
    End Sub

    ''' <summary>Layout rectangle back from the (edited) screen rectangle; recurse does the same for the children.</summary>
    Public Sub FromScreen(ByVal recurse As Boolean)
        Dim o As Point = origin()
        Dim sx As Single = If(scrScale.X = 0, 1, scrScale.X)
        Dim sy As Single = If(scrScale.Y = 0, 1, scrScale.Y)
        relR = New Rectangle(CInt((scrR.X - o.X) / sx), CInt((scrR.Y - o.Y) / sy), CInt(scrR.Width / sx), CInt(scrR.Height / sy))
        dopoints()
        ' What follows from the place (a hosted control's) follows the move at once.
        _updateRect(lastclip, False)
        If recurse AndAlso gChild IsNot Nothing Then
            For Each w As wc In gChild
                w.FromScreen(True)
            Next
        End If
    End Sub

    ''' <summary>Layout points back from the (edited) screen points.</summary>
    Public Sub PtFromScreen()
        Dim sx As Single = If(scrScale.X = 0, 1, scrScale.X)
        Dim sy As Single = If(scrScale.Y = 0, 1, scrScale.Y)
        For i As Integer = 0 To Math.Min(relP.Length, scrP.Length) - 1
            relP(i) = New PointF((scrP(i).X - scrR.X) / sx, (scrP(i).Y - scrR.Y) / sy)
        Next
        ptsStr = pts2str(relP)
        ptsRead = ptsStr
    End Sub

    ''' <summary>
    ''' Takes the point text again when it was changed (else the text follows points changed in
    ''' place), the labels, and lays the widget out anew.
    ''' </summary>
    Public Sub recalc()
        If ptsStr <> ptsRead Then
            relP = str2pts(ptsStr)
            ptsRead = ptsStr
        Else
            ptsStr = pts2str(relP)
            ptsRead = ptsStr
        End If
        npts = relP.Length
        parselabel(0)
        _ToScreen(lastclip, True)
        _layout()
    End Sub

    ''' <summary>Font f scaled by scale (at least 1 unit).</summary>
    Public Function scalefont(ByVal f As Font, ByVal scale As Single) As Font
        If f Is Nothing Then f = SystemFonts.DefaultFont
        If scale <= 0 OrElse scale = 1 Then Return f
        Return New Font(f.FontFamily, Math.Max(1.0F, f.Size * scale), f.Style, f.Unit)
    End Function

    ''' <summary>Loads the part images (partsfn, from the visuals directory) and the background image, sized to the widget.</summary>
    Public Sub dopics()
        If bgndfn > String.Empty Then bgnd = loadpic(bgndfn)
        If partsfn Is Nothing Then partsfn = New String() {}
        nParts = Math.Min(nParts, partsfn.Length)
        If nParts = 0 Then nParts = partsfn.Length
        If parts Is Nothing OrElse parts.Length <> nParts Then ReDim Preserve parts(nParts - 1)
        Dim sz As Size() = getSizes()
        For i As Integer = 0 To nParts - 1
            Dim im As Image = loadpic(partsfn(i))
            If im Is Nothing Then Continue For
            If sz IsNot Nothing AndAlso i < sz.Length AndAlso sz(i).Width > 0 AndAlso sz(i).Height > 0 Then
                parts(i) = New Bitmap(im, sz(i))
            ElseIf scrScale.X <> 1 OrElse scrScale.Y <> 1 Then
                parts(i) = New Bitmap(im, Math.Max(1, CInt(im.Width * scrScale.X)), Math.Max(1, CInt(im.Height * scrScale.Y)))
            Else
                parts(i) = im
            End If
        Next
    End Sub

    ''' <summary>Image of file fn (relative to the visuals directory), kept in extd.picCache; Nothing if it can't be read.</summary>
    Protected Shared Function loadpic(ByVal fn As String) As Image
        If String.IsNullOrEmpty(fn) Then Return Nothing
        Dim im As Image = Nothing
        Dim cache As Dictionary(Of String, Image) = If(extd Is Nothing, Nothing, extd.picCache)
        If cache IsNot Nothing AndAlso cache.TryGetValue(fn, im) Then Return im
        Try
            Dim full As String = fn
            If Not IO.Path.IsPathRooted(fn) AndAlso extd IsNot Nothing AndAlso extd.visdir > String.Empty Then full = IO.Path.Combine(extd.visdir, fn)
            If Not IO.File.Exists(full) Then Return Nothing
            Using s As New IO.FileStream(full, IO.FileMode.Open, IO.FileAccess.Read)
                im = New Bitmap(Image.FromStream(s))
            End Using
        Catch ex As Exception
            Tracer("image " & fn & ": " & ex.Message, 1)
            Return Nothing
        End Try
        If cache IsNot Nothing Then cache(fn) = im
        Return im
    End Function

    ''' <summary>Sizes wanted for the part images (Nothing: their own size scaled like the widget).</summary>
    Public Overridable Function getSizes() As Size()
        Return Nothing
    End Function
#End Region

#Region "xml"
    ''' <summary>
    ''' Builds the widget from its element with graph g (Nothing: the parent's graph; a graph view
    ''' without one takes the main graph or a new one): the common attributes, then the widget's own (_fromXML),
    ''' then, when kids is set, a child widget for each child element (a graph element "pg" becomes
    ''' the graph of the siblings after it and of its own children); a widget that kept its child
    ''' elements as templatexml (the channel editor) builds its children itself.
    ''' </summary>
    Public Sub fromXML(ByVal el As xmlelement2, ByVal g As graphV, ByVal plot As Object, ByVal kids As Boolean)
        If g IsNot Nothing Then mygraph = g
        If mygraph Is Nothing AndAlso parent IsNot Nothing Then mygraph = parent.mygraph
        If mygraph Is Nothing AndAlso isgraph Then
            mygraph = If(extd IsNot Nothing AndAlso extd.allgraphs IsNot Nothing AndAlso extd.allgraphs.Count > 0, extd.allgraphs(0), New graphV)
        End If
        myplot = plot
        If el Is Nothing Then Return
        name = el.GetAttribute("name")
        relR = New Rectangle(vali(el.GetAttribute("left")), vali(el.GetAttribute("top")), vali(el.GetAttribute("width")), vali(el.GetAttribute("height")))
        ptsStr = el.GetAttribute("pts")
        ptsRead = ptsStr
        relP = str2pts(ptsStr)
        npts = relP.Length
        labelstr = el.GetAttribute("labels")
        If el.HasAttribute("font") Then fontr = str2font(el.GetAttribute("font"))
        If el.HasAttribute("Color") Then colorP = conv.str2color(el.GetAttribute("Color"))
        If el.HasAttribute("color2") Then color2 = conv.str2color(el.GetAttribute("color2"))
        If el.HasAttribute("bgcolor") Then bgndcol = conv.str2color(el.GetAttribute("bgcolor"))
        If el.HasAttribute("low") Then minV = CSng(val(el.GetAttribute("low")))
        If el.HasAttribute("high") Then maxV = CSng(val(el.GetAttribute("high")))
        If el.HasAttribute("int") Then graphVar = vali(el.GetAttribute("int"))
        varname = el.GetAttribute("selector")
        aspect = el.GetAttribute("aspect") = "T"
        bgndfn = el.GetAttribute("bgnd")
        align.Alignment = CType(vali(el.GetAttribute("halign")), StringAlignment)
        align.LineAlignment = CType(vali(el.GetAttribute("valign")), StringAlignment)
        Dim pl As New List(Of String)
        Do While el.HasAttribute("part" & pl.Count)
            pl.Add(el.GetAttribute("part" & pl.Count))
        Loop
        partsfn = pl.ToArray
        nParts = partsfn.Length
        br = New SolidBrush(colorP)
        parselabel(0)
        _fromXML(el)
        If Not kids OrElse templatexml IsNot Nothing Then Return
        Dim cg As graphV = If(TypeOf Me Is graphV, DirectCast(Me, graphV), mygraph)
        For Each n As XmlNode In el.ChildNodes
            Dim x As xmlelement2 = TryCast(n, xmlelement2)
            If x Is Nothing Then Continue For
            Dim w As wc = newvisc(Me, x.Name)
            w.fromXML(x, cg, plot, True)
            If TypeOf w Is graphV Then cg = DirectCast(w, graphV)
        Next
    End Sub

    ''' <summary>Reads what a widget type keeps in its element beyond the common attributes.</summary>
    Public Overridable Sub _fromXML(ByVal elem As xmlelement2)
    End Sub

    ''' <summary>The widget and its children (or its templatexml) as an element of doc.</summary>
    Public Function toXML(ByVal doc As xmldocument2) As xmlelement2
        Dim el As xmlelement2 = DirectCast(doc.CreateElement(type), xmlelement2)
        _toXML(el)
        value2XML(el, "name", name)
        value2XML(el, "left", relR.X.ToString)
        value2XML(el, "top", relR.Y.ToString)
        value2XML(el, "width", relR.Width.ToString)
        value2XML(el, "height", relR.Height.ToString)
        If ptsStr > String.Empty Then value2XML(el, "pts", ptsStr)
        If labelstr > String.Empty Then value2XML(el, "labels", labelstr)
        If fontr IsNot Nothing Then value2XML(el, "font", font2str(fontr))
        value2XML(el, "Color", conv.color2str(colorP))
        value2XML(el, "color2", conv.color2str(color2))
        value2XML(el, "bgcolor", conv.color2str(bgndcol))
        value2XML(el, "low", minV.ToString(Globalization.CultureInfo.InvariantCulture))
        value2XML(el, "high", maxV.ToString(Globalization.CultureInfo.InvariantCulture))
        If graphVar <> -1 Then value2XML(el, "int", graphVar.ToString)
        If varname > String.Empty Then value2XML(el, "selector", varname)
        If aspect Then value2XML(el, "aspect", "T")
        If bgndfn > String.Empty Then value2XML(el, "bgnd", bgndfn)
        If align.Alignment <> StringAlignment.Near Then value2XML(el, "halign", CInt(align.Alignment).ToString)
        If align.LineAlignment <> StringAlignment.Near Then value2XML(el, "valign", CInt(align.LineAlignment).ToString)
        For i As Integer = 0 To Math.Min(nParts, partsfn.Length) - 1
            value2XML(el, "part" & i, partsfn(i))
        Next
        If templatexml IsNot Nothing Then
            el.InnerXml = templatexml
        ElseIf gChild IsNot Nothing Then
            For Each w As wc In gChild
                el.AppendChild(w.toXML(doc))
            Next
        End If
        Return el
    End Function

    ''' <summary>Writes what a widget type keeps in its element beyond the common attributes.</summary>
    Public Overridable Sub _toXML(ByVal obj As xmlelement2)
    End Sub

    ''' <summary>
    ''' Writes attribute name=v unless the element has it already: a widget writes its own values
    ''' before the common ones, and its values win.
    ''' </summary>
    Public Sub value2XML(ByVal obj As xmlelement2, ByVal name As String, ByVal v As String)
        If obj.HasAttribute(name) Then Return
        obj.SetAttribute(name, If(v, String.Empty))
    End Sub

    ''' <summary>
    ''' The widget's own element as XML text, without its children, for an error report that puts
    ''' it at position start; len returns its length, the part to highlight.
    ''' </summary>
    Public Function getxml(ByVal start As Integer, ByRef len As Integer) As String
        Dim doc As New xmldocument2
        Dim el As xmlelement2 = toXML(doc)
        While el.HasChildNodes
            el.RemoveChild(el.FirstChild)
        End While
        Dim s As String = el.OuterXml
        len = s.Length
        Return s
    End Function

    ''' <summary>Layout points from text "x,y x,y ..." (";" also separates).</summary>
    Public Shared Function str2pts(ByVal s As String) As PointF()
        Dim l As New List(Of PointF)
        If s Is Nothing Then Return l.ToArray
        For Each p As String In s.Split(New Char() {" "c, ";"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim xy As String() = p.Split(","c)
            l.Add(New PointF(CSng(val(xy(0))), CSng(If(xy.Length > 1, val(xy(1)), 0))))
        Next
        Return l.ToArray
    End Function

    ''' <summary>Text of layout points (inverse of str2pts).</summary>
    Public Shared Function pts2str(ByVal p As PointF()) As String
        Dim l As New List(Of String)
        For Each q As PointF In p
            l.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1}", Math.Round(q.X, 2), Math.Round(q.Y, 2)))
        Next
        Return String.Join(" ", l.ToArray)
    End Function
#End Region

#Region "cfg"
    ''' <summary>
    ''' Writes the widget's settings into the device cfg under name and returns the property types
    ''' the settings dialog shows (widgets add theirs); the root call (name "") does every named widget.
    ''' </summary>
    Public Overridable Function _tocfg(ByVal name As String) As String
        If name > String.Empty AndAlso d IsNot Nothing AndAlso d.cfg IsNot Nothing Then
            d.cfg.setEntryItem(name, "labels", labelstr)
            d.cfg.setEntryItem(name, "min", minV.ToString(Globalization.CultureInfo.InvariantCulture))
            d.cfg.setEntryItem(name, "max", maxV.ToString(Globalization.CultureInfo.InvariantCulture))
        End If
        tocfgChildren()
        Return "labels,min,max,"
    End Function

    ''' <summary>Every named widget below this one writes its settings under its name.</summary>
    Protected Sub tocfgChildren()
        If gChild Is Nothing Then Return
        For Each w As wc In gChild
            If w.name > String.Empty Then w._tocfg(w.name) Else w.tocfgChildren()
        Next
    End Sub

    ''' <summary>Applies the widget's cfg entry: labels, min and max.</summary>
    Public Overridable Sub _frcfg(ByVal s As Dictionary(Of String, String))
        If s Is Nothing Then Return
        Dim v As String = Nothing
        If s.TryGetValue("labels", v) Then
            labelstr = v
            parselabel(0)
        End If
        If s.TryGetValue("min", v) Then minV = CSng(val(v))
        If s.TryGetValue("max", v) Then maxV = CSng(val(v))
    End Sub

    ''' <summary>
    ''' After a layout is loaded: every widget of the tree takes its cfg entry (by its name, Nothing where it has none) and the
    ''' registered functions or the device channel named by its varname.
    ''' </summary>
    Public Sub layoutwithcfg()
        Dim fe As funcEntry = Nothing
        If varname > String.Empty AndAlso funcs.TryGetValue(varname, fe) Then
            If fe.g IsNot Nothing Then getFunc = fe.g
            If fe.s IsNot Nothing Then setFunc = fe.s
        ElseIf varname > String.Empty AndAlso d IsNot Nothing AndAlso d.dat IsNot Nothing AndAlso d.dat.lookupInt(varname) >= 0 Then
            ' A selector naming a device channel: the widget shows and sends that channel.
            varp = d.dat.lookupInt(varname)
            vvarp = varp
            getFunc = AddressOf readV
            setFunc = AddressOf send
        End If
        If name > String.Empty AndAlso d IsNot Nothing AndAlso d.cfg IsNot Nothing AndAlso d.cfg.hasEntry(name) Then
            _frcfg(d.cfg.getEntry(name))
        Else
            _frcfg(Nothing)
        End If
        If gChild IsNot Nothing Then
            For Each w As wc In gChild
                w.layoutwithcfg()
            Next
        End If
    End Sub

    ''' <summary>Registers a named get/set pair; widgets whose varname is name are bound to it (layoutwithcfg).</summary>
    Public Sub addFunc(ByVal name As String, ByVal name2 As String, ByVal g As doGet, ByVal s As doSet)
        funcs(name) = New funcEntry With {.name = name, .label = name2, .g = g, .s = s}
    End Sub
#End Region

#Region "values and labels"
    ''' <summary>
    ''' Value of a two-state function in the form md asks for: 0 Boolean, 1 Integer (1 = on),
    ''' 2 Double, 3 text ("On"/"Off").
    ''' </summary>
    Public Function modeRet(ByVal md As Integer, ByVal state As Boolean) As Object
        Select Case md
            Case 0 : Return state
            Case 1 : Return If(state, 1, 0)
            Case 2 : Return If(state, 1.0, 0.0)
            Case Else : Return If(state, "On", "Off")
        End Select
    End Function

    ''' <summary>
    ''' Labels and their values from labelstr, items separated by ",": "text:value" or a number.
    ''' With v other than 0 numbers are multiplied by v and shown scaled (a gain or a scale per
    ''' division).
    ''' </summary>
    Public Sub parselabel(ByVal v As Double)
        Dim items As String() = If(labelstr, String.Empty).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        ReDim labels(items.Length - 1)
        ReDim labv(items.Length - 1)
        For i As Integer = 0 To items.Length - 1
            Dim it As String = items(i).Trim
            Dim col As Integer = it.LastIndexOf(":"c)
            If col > 0 Then
                labels(i) = it.Substring(0, col)
                labv(i) = val(it.Substring(col + 1))
            Else
                labv(i) = val(it)
                If v <> 0 AndAlso Double.TryParse(it, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                    labv(i) *= v
                    labels(i) = labv(i).ToString("G4", Globalization.CultureInfo.InvariantCulture)
                Else
                    labels(i) = it
                End If
            End If
        Next
        nlabels = Math.Max(0, items.Length - 1)
    End Sub

    ''' <summary>doGet for a widget bound to a device channel: 0 text, 1 Integer, 2 Double, 3 text in the channel's base.</summary>
    Public Function readV(ByVal varp As Integer, ByVal md As Integer) As Object
        If d Is Nothing OrElse d.dat Is Nothing OrElse varp < 0 OrElse varp >= d.dat.ch.Count Then Return 0
        Dim c As extch = d.dat.ch(varp)
        Select Case md
            Case 1 : Return c.getint
            Case 2 : Return c.getdbl
            Case Else : Return c.tostr(c.getdbl)
        End Select
    End Function

    ''' <summary>doSet for a widget bound to a device channel: sends the text to it.</summary>
    Public Function send(ByVal varp As Integer, ByVal v As String) As Boolean
        If d Is Nothing OrElse d.dat Is Nothing OrElse varp < 0 OrElse varp >= d.dat.ch.Count Then Return False
        extd.sendStrToCh(d.dat.ch(varp), v)
        Return True
    End Function
#End Region

#Region "mouse"
    ''' <summary>
    ''' Hit-test: in edit mode the widget's handles (_doMoveCtrl) first; then the children, the
    ''' last drawn first; then in edit mode anywhere inside moves the widget (the root gives mdNone).
    ''' Nothing outside, so widget types test their own parts after this.
    ''' </summary>
    Public Overridable Function _doMove(ByVal p As Point) As moveres
        Dim editing As Boolean = extd IsNot Nothing AndAlso extd.editing
        Dim r As moveres
        If editing Then
            r = _doMoveCtrl(p)
            If r IsNot Nothing Then Return r
        End If
        If gChild IsNot Nothing Then
            For i As Integer = gChild.Count - 1 To 0 Step -1
                r = gChild(i)._doMove(p)
                If r IsNot Nothing Then Return r
            Next
        End If
        If editing AndAlso scrR.Contains(p) Then
            If parent Is Nothing Then Return New moveres(Cursors.Default, Me, mdNone)
            Return New moveres(Cursors.SizeAll, Me, mdMove)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Hit-test of the edit handles only: a reference point (mdPoint - i), the bottom right corner
    ''' (mdSize) or the border (mdMove), the root having only its points; Nothing elsewhere.
    ''' </summary>
    Public Overridable Function _doMoveCtrl(ByVal p As Point) As moveres
        If scrP IsNot Nothing Then
            For i As Integer = 0 To scrP.Length - 1
                If Math.Abs(p.X - scrP(i).X) <= handle AndAlso Math.Abs(p.Y - scrP(i).Y) <= handle Then
                    Return New moveres(Cursors.Cross, Me, mdPoint - i)
                End If
            Next
        End If
        Dim outer As Rectangle = scrR
        outer.Inflate(handle, handle)
        If parent Is Nothing OrElse Not outer.Contains(p) Then Return Nothing
        If Math.Abs(p.X - scrR.Right) <= handle * 2 AndAlso Math.Abs(p.Y - scrR.Bottom) <= handle * 2 Then
            Return New moveres(Cursors.SizeNWSE, Me, mdSize)
        End If
        Dim inner As Rectangle = scrR
        inner.Inflate(-handle, -handle)
        If Not inner.Contains(p) Then Return New moveres(Cursors.SizeAll, Me, mdMove)
        Return Nothing
    End Function

    ''' <summary>
    ''' Drag by difs with the part extd.curmode picked: the edit codes move, size or move one point;
    ''' widget types handle their own parts.
    ''' </summary>
    Public Overridable Function _doDrag(ByVal cp As Point, ByVal curP As Point, ByVal difs As Size) As Cursor
        Dim md As Integer = If(extd Is Nothing, 0, extd.curmode)
        Select Case md
            Case mdMove
                scrR.Offset(difs.Width, difs.Height)
                FromScreen(False)
                Return Cursors.SizeAll
            Case mdSize
                scrR.Size += difs
                FromScreen(False)
                Return Cursors.SizeNWSE
            Case Is <= mdPoint
                Dim i As Integer = mdPoint - md
                If i < scrP.Length Then
                    scrP(i).Offset(difs.Width, difs.Height)
                    PtFromScreen()
                End If
                Return Cursors.Cross
        End Select
        Return Cursors.Default
    End Function

    ''' <summary>Click (mouse down) on the part extd.curmode; widget types with clickable parts override it.</summary>
    Public Overridable Sub _doclick(ByVal p As Point)
    End Sub

    ''' <summary>Mouse up after a click without drag.</summary>
    Public Overridable Sub _dopostclick(ByVal p As Point)
    End Sub

    ''' <summary>Tooltip for x,y: the name and bound variable of the widget.</summary>
    Public Overridable Function gettooltip(ByVal x As Integer, ByVal y As Integer) As String
        If varname > String.Empty AndAlso varname <> name Then Return String.Format("{0} ({1})", name, varname)
        Return If(name, String.Empty)
    End Function
#End Region

#Region "paint"
    ''' <summary>Static layer: the background image (the root without one fills with bgndcol), then the widget (_Paint, which paints the children).</summary>
    Public Overridable Sub _Paintimg(ByVal tgfx As Graphics)
        If bgnd IsNot Nothing Then
            tgfx.DrawImage(bgnd, scrR)
        ElseIf parent Is Nothing Then
            Using b As New SolidBrush(bgndcol)
                tgfx.FillRectangle(b, scrR)
            End Using
        End If
        _Paint(tgfx)
    End Sub

    ''' <summary>Dynamic layer: the widget (_PaintF, which paints the children's).</summary>
    Public Overridable Sub _PaintImgF(ByVal tgfx As Graphics)
        _PaintF(tgfx)
    End Sub

    ''' <summary>
    ''' Static drawing: the part image of the current value (an image widget shows part 0), then the
    ''' children's static layers. Containers that show only some children (tabs) override it.
    ''' </summary>
    Public Overridable Sub _Paint(ByVal tgfx As Graphics)
        If parts IsNot Nothing AndAlso parts.Length > 0 Then
            Dim im As Image = parts(Math.Max(0, Math.Min(value, parts.Length - 1)))
            If im IsNot Nothing Then tgfx.DrawImage(im, scrR)
        End If
        paintChildren(tgfx)
    End Sub

    ''' <summary>The static layers of the children.</summary>
    Protected Sub paintChildren(ByVal tgfx As Graphics)
        If gChild Is Nothing Then Return
        For Each w As wc In gChild
            w._Paintimg(tgfx)
        Next
    End Sub

    ''' <summary>Dynamic drawing (values): the children's dynamic layers; widget types draw their values.</summary>
    Public Overridable Sub _PaintF(ByVal tgfx As Graphics)
        If gChild Is Nothing Then Return
        For Each w As wc In gChild
            w._PaintImgF(tgfx)
        Next
    End Sub

    ''' <summary>Edit-mode decoration of a selected widget: its outline, point handles and size handle.</summary>
    Public Sub drawActive(ByVal g As Graphics)
        Using pen As New Pen(Color.Red, 1)
            pen.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawRectangle(pen, scrR)
        End Using
        For Each p As Point In scrP
            g.DrawRectangle(Pens.Blue, p.X - handle, p.Y - handle, handle * 2, handle * 2)
        Next
        g.FillRectangle(Brushes.Red, scrR.Right - handle, scrR.Bottom - handle, handle * 2, handle * 2)
    End Sub

    ''' <summary>Draws s (the widget's name) centred under the widget, or above it when above is set.</summary>
    Public Sub labelpos(ByVal g As Graphics, ByVal s As String, ByVal above As Boolean)
        If String.IsNullOrEmpty(s) Then Return
        Dim sz As SizeF = g.MeasureString(s, fontP)
        Dim x As Single = scrR.X + (scrR.Width - sz.Width) / 2
        Dim y As Single = If(above, scrR.Y - sz.Height, scrR.Bottom)
        g.DrawString(s, fontP, br, x, y)
    End Sub

    ''' <summary>Draws s at p in the colour of channel chn on a white ground; returns the width drawn.</summary>
    Public Function drawst(ByVal g As Graphics, ByVal s As String, ByVal p As Point, Optional ByVal chn As Integer = 0) As Integer
        If String.IsNullOrEmpty(s) Then Return 0
        Dim sz As Size = g.MeasureString(s, fontP).ToSize
        g.FillRectangle(Brushes.White, New Rectangle(p, sz))
        Dim c As Color = If(mcolors IsNot Nothing AndAlso chn >= 0 AndAlso chn < mcolors.Length, mcolors(chn), colorP)
        Using b As New SolidBrush(c)
            g.DrawString(s, fontP, b, p)
        End Using
        Return sz.Width
    End Function
#End Region
End Class
