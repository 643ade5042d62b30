Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports vpwidget

''' <summary>A widget type for the tests: one extra attribute of its own and one clickable part.</summary>
Public Class TestW
    Inherits wc
    Public extra As String = String.Empty
    Public Sub New()
        MyBase.New("testw", "tests", String.Empty, True, False)
    End Sub
    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        extra = elem.GetAttribute("extra")
    End Sub
    Public Overrides Sub _toXML(ByVal obj As xmlelement2)
        value2XML(obj, "extra", extra)
    End Sub
    Public Overrides Function _doMove(ByVal p As Point) As moveres
        Dim r = MyBase._doMove(p)
        If r IsNot Nothing Then Return r
        If Not scrR.Contains(p) Then Return Nothing
        Return New moveres(Cursors.Hand, Me, 1)
    End Function
End Class

''' <summary>Application state for the tests: only the plain fields are used.</summary>
Public Class WidgetTestExt
    Inherits ExtData
    Public Overrides Function GetShortPath(ByVal longPath As String) As String
        Return Nothing
    End Function
    Public Overrides Function getcom(ByVal d As compilerC) As ComlinkC
        Return Nothing
    End Function
    Public Overrides Sub finishcfg(ByVal md As compilerC)
    End Sub
    Public Overrides Sub enddevices()
    End Sub
    Public Overrides Sub switchdevice(ByVal f As String, Optional ByRef nick As String = Nothing)
    End Sub
    Public Overrides Function ReadHub(ByVal addr As Integer, ByRef res As Integer) As Boolean
        Return Nothing
    End Function
    Public Overrides Sub showreg(ByVal s As String)
    End Sub
    Public Overrides Function allow(ByVal b As Integer) As Boolean
        Return Nothing
    End Function
    Public Overrides Sub sendDefaults()
    End Sub
    Public Overrides Sub sendStrToCh(ByVal c As extch, ByVal str As String)
    End Sub
    Public Overrides Function send(ByVal cfg As Integer, ByVal val As Double, Optional ByVal flush As Boolean = True) As UInteger
        Return Nothing
    End Function
    Public Overrides Function send(ByVal cfg As Integer, ByVal val As Integer, Optional ByVal flush As Boolean = True) As UInteger
        Return Nothing
    End Function
    Public Overrides Function send(ByVal cfg As Integer, ByVal val As String, Optional ByVal flush As Boolean = True) As String
        Return Nothing
    End Function
    Public Overrides Function send(ByVal cfg As Integer, ByVal b() As Byte, ByVal len As Integer, ByVal terminate As Boolean, Optional ByVal flush As Boolean = True) As UInteger
        Return Nothing
    End Function
    Public Overrides Sub sendcmd(ByVal val As Byte, Optional ByVal flush As Boolean = True)
    End Sub
    Public Overrides Sub sendterm(ByVal val As Byte, Optional ByVal flush As Boolean = True)
    End Sub
    Public Overrides Function fromfloat(ByVal i As Integer) As Double
        Return Nothing
    End Function
    Public Overrides Function makeFileShort(ByVal bd As String, ByVal f As String) As String
        Return Nothing
    End Function
    Public Overrides Function makeFileLong(ByVal bd As String, ByVal inp As String) As String
        Return Nothing
    End Function
    Public Overrides Function str2val(ByVal s As String) As Double
        Return Nothing
    End Function
    Public Overrides Sub addUndo()
    End Sub
    Public Overrides Sub updateFrame()
    End Sub
    Public Overrides Sub doeeprom(ByVal s As String)
    End Sub
    Public Overrides Sub reset()
    End Sub
    Public Overrides Sub msg(ByVal str As String, Optional ByVal r As String = "Error")
    End Sub
    Public Overrides Sub msgl(ByVal str As String, ByVal link As String, Optional ByVal r As String = "Error")
    End Sub
    Public Overrides Sub viewtext(ByVal s As String, ByVal t As String)
    End Sub
    Public Overrides Function errmsg(ByVal ex As Exception, ByVal exp As String, Optional ByVal l As String = "") As Boolean
        Return Nothing
    End Function
    Public Overrides Function callDos(ByVal setd As Dictionary(Of String, String), ByVal app As String, ByVal workingdir As String, ByVal arg As String, ByVal err As DataReceivedEventHandler) As Process
        Return Nothing
    End Function
    Public Overrides Sub firstview2()
    End Sub
    Public Overrides Function connectProp(Optional ByVal wait As Boolean = False) As Boolean
        Return Nothing
    End Function
    Public Overrides Function pause() As Boolean
        Return Nothing
    End Function
    Public Overrides Function disconnectProp() As Boolean
        Return Nothing
    End Function
    Public Overrides Function fbyte(ByVal n As Integer) As Integer
        Return Nothing
    End Function
    Public Overrides Sub setfbyte(ByVal n As Integer, ByVal v As Integer)
    End Sub
    Public Overrides Function initfirm(ByVal sdir As String, ByVal ext2 As String) As Boolean
        Return Nothing
    End Function
    Public Overrides Function getcfgtext(Optional ByVal fmt As String = "{0}:{1}{2}") As String
        Return Nothing
    End Function
    Public Overrides Sub addrecent(ByVal fn As String)
    End Sub
    Public Overrides Function niceScale(ByVal r As Double, ByRef off As Integer) As Double
        Return Nothing
    End Function
    Public Overrides Function unsciU(ByVal v As String, ByVal ch As extch) As Double
        Return Nothing
    End Function
    Public Overrides Function unsci(ByVal v As String) As Double
        Return Nothing
    End Function
    Public Overrides Function getmy(ByVal s As String) As Object
        Return Nothing
    End Function
    Public Overrides Function sciString(ByVal v As Double, ByVal fmt As String, Optional ByVal n As Integer = 3) As String
        Return Nothing
    End Function
    Public Overrides Function getunit(ByVal v As Double) As Integer
        Return Nothing
    End Function
End Class

<Collection("vpwidget globals")>
Public Class WidgetTests
    Implements IDisposable

    Public Sub New()
        widgetl("testw") = GetType(TestW)
        extd = New WidgetTestExt
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        extd = Nothing
    End Sub

    ''' <summary>A root 200x100 laid out on a 400x200 clip (scale 2) with a child at 10,10 of 40x20 with two points.</summary>
    Private Function tree() As TestW
        Dim root As New TestW With {.relR = New Rectangle(0, 0, 200, 100)}
        Dim w = DirectCast(newvisc(root, "testw"), TestW)
        w.relR = New Rectangle(10, 10, 40, 20)
        w.ptsStr = "5,5 30,15"
        w.recalc()
        root._ToScreen(New Rectangle(0, 0, 400, 200), True)
        Return root
    End Function

    <Fact>
    Public Sub HitTestGivesPartsAndEditCodes()
        Dim root = tree()
        Dim w = root.gChild(0)
        Assert.Equal(New Rectangle(20, 20, 80, 40), w.scrR)
        Assert.Equal(New Point(30, 30), w.scrP(0))
        ' In use the child's own part is hit; outside every widget nothing.
        Assert.Equal(1, root._doMove(New Point(60, 40)).nn)
        Assert.Same(w, root._doMove(New Point(60, 40)).o)
        Assert.Equal(1, root._doMove(New Point(300, 150)).nn)
        Assert.Null(w._doMove(New Point(300, 150)))
        ' In edit mode: a point, the size corner, the inside (move) and the root's background.
        extd.editing = True
        Assert.Equal(wc.mdPoint - 1, root._doMove(New Point(80, 50)).nn)
        Assert.Equal(wc.mdSize, root._doMove(New Point(99, 59)).nn)
        Assert.Equal(wc.mdMove, root._doMove(New Point(50, 45)).nn)
        Assert.Equal(wc.mdNone, root._doMove(New Point(300, 150)).nn)
    End Sub

    <Fact>
    Public Sub DraggingMovesPointsAndWidgetInLayoutUnits()
        Dim root = tree()
        Dim w = root.gChild(0)
        extd.editing = True
        extd.curmode = root._doMove(New Point(80, 50)).nn
        w._doDrag(New Point(90, 60), New Point(80, 50), New Size(10, 10))
        Assert.Equal(New Point(90, 60), w.scrP(1))
        Assert.Equal(New PointF(35, 20), w.relP(1))
        Assert.Equal("5,5 35,20", w.ptsStr)
        extd.curmode = wc.mdMove
        w._doDrag(New Point(0, 0), New Point(0, 0), New Size(20, -10))
        Assert.Equal(New Rectangle(20, 5, 40, 20), w.relR)
        ' The points move with the widget.
        Assert.Equal(New Point(50, 20), w.scrP(0))
        extd.curmode = wc.mdSize
        w._doDrag(New Point(0, 0), New Point(0, 0), New Size(20, 20))
        Assert.Equal(New Size(50, 30), w.relR.Size)
    End Sub

    <Fact>
    Public Sub ParametersSurviveXmlRoundTrip()
        Dim root = tree()
        Dim w = DirectCast(root.gChild(0), TestW)
        w.name = "gain"
        w.labelstr = "Off:0,On:1"
        w.parselabel(0)
        w.colorP = Color.FromArgb(255, 10, 20, 30)
        w.minV = -5
        w.maxV = 2.5
        w.varname = "ch1"
        w.extra = "mine"
        w.partsfn = New String() {"a.gif", "b.gif"}
        w.nParts = 2
        Dim doc As New xmldocument2
        Dim el = root.toXML(doc)
        Dim back As New TestW
        back.fromXML(el, Nothing, Nothing, True)
        Dim c = DirectCast(back.gChild(0), TestW)
        Assert.Same(back, c.parent)
        Assert.Equal("gain", c.name)
        Assert.Equal(New Rectangle(10, 10, 40, 20), c.relR)
        Assert.Equal("5,5 30,15", c.ptsStr)
        Assert.Equal(New PointF(30, 15), c.relP(1))
        Assert.Equal(New String() {"Off", "On"}, c.labels)
        Assert.Equal(New Double() {0, 1}, c.labv)
        Assert.Equal(1, c.nlabels)
        Assert.Equal(w.colorP.ToArgb, c.colorP.ToArgb)
        Assert.Equal(-5.0F, c.minV)
        Assert.Equal(2.5F, c.maxV)
        Assert.Equal("ch1", c.varname)
        Assert.Equal("mine", c.extra)
        Assert.Equal(New String() {"a.gif", "b.gif"}, c.partsfn)
    End Sub

    <Fact>
    Public Sub TraceScaleAndOffsetArithmetic()
        Dim v As New TestGraph
        v.mygraph = New graphV
        Dim g As New graphCh With {.cntPdiv = 50, .cntmid = 100}
        v.mygraph.ch.Add(g)
        v.grid = New Rectangle(0, 0, 500, 200)
        v.calcscales()
        ' A division of 20 px holds 50 counts; cntmid sits in the middle.
        Assert.Equal(0.4, v.vscrscale(0), 6)
        Assert.Equal(100.0, v.valToScrY(0, 100), 6)
        Assert.Equal(150.0, v.scrYToVal(0, 80), 6)
        Assert.Equal(-25.0, v.scaleScrToVal(0, 10), 6)
        ' Dragging the trace down 20 px raises the centre value by 50 counts.
        v.changeTraceOffset(0, 20)
        Assert.Equal(150, g.cntmid)
        Assert.Equal(120.0, v.valToScrY(0, 100), 6)
        v.setTraceOffset(0, New Point(0, 100))
        Assert.Equal(0, g.cntmid)
        v.mygraph.changeTraceScale(0, 2)
        v.calcscales()
        Assert.Equal(100.0, g.cntPdiv, 6)
        Assert.Equal(0.2, v.vscrscale(0), 6)
        ' XY: cntmid at mid, cntPdiv counts per tenth of the width.
        Dim xs, xo As Double
        v.getxfactors(xs, xo, 500, 250, New graphCh With {.cntPdiv = 10, .cntmid = 20})
        Assert.Equal(250.0, 20 * xo + xs, 6)
        Assert.Equal(300.0, 30 * xo + xs, 6)
    End Sub

    <Fact>
    Public Sub NewviscCreatesRegisteredTypeAndRejectsUnknownKey()
        Dim root As New TestW
        Dim w = newvisc(root, "testw")
        Assert.IsType(Of TestW)(w)
        Assert.Same(root, w.parent)
        Assert.Contains(w, root.gChild)
        Dim ex = Assert.Throws(Of globals.wdgtex)(Function() newvisc(root, "nosuchwidget"))
        Assert.Contains("nosuchwidget", ex.Message)
        Assert.Single(root.gChild)
    End Sub
End Class

Public Class TestGraph
    Inherits baseGraphV
    Public Sub New()
        MyBase.New("testgraph", "tests", String.Empty, True, True)
    End Sub
End Class
