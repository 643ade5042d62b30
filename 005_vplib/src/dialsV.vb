Imports vpwidget
Imports System.Windows.Forms
Imports System.Drawing
Imports vpwidget.globals
Imports System.Xml

Partial Public Class dialsV
	Inherits wc

	Protected haslabels As Boolean
	Protected maxRad As Double
	Protected minRad As Double
	Protected difRad As Double 'difference in radians
	Protected dragRad As Double 'radians during drag
	Protected centX As Integer , centY As Integer 'coordinates of center
	Protected arrowLength As Integer 'distance between center and tick
	Protected cfgX As Integer, cfgY As Integer 'used to store how close the position of configX,configY is to the head of the arrow
	Protected arrowpts as point()
	Protected arrowhead As Rectangle
	Protected swp As Double 'sweep of label in definding direction
	Protected displaymode As Integer
	Protected chcolor As Boolean 'when a color is selected, label the fill with the color, not the value
	Public clicker() As Rectangle 'rectangles to the left to right of onscreen label for changing increment
	protected doexp As Boolean
	Protected dobetween As Boolean 'should values be between given labels, or exactly equal to them
	protected newrad As Boolean 'radius has been set outside of kDrag, so update without saving
	Enum displaymodee
		arrow = 0
		turnimage = 1
		placeimage = 2
		dial = 3
	End Enum

	Sub New()
		MyBase.New(cFromSID( 1280486544), cFromSID( 1280486557), cFromSID( 1280486536), False, False)
	End Sub

	Public Overrides Sub _Paintf(ByVal tgfx As System.Drawing.Graphics)
		drawknob(tgfx, True) 'if the dial goes in the foreground, draw the knob
	End Sub
	Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
	End Sub

	Public Overrides Function _updateRect(ByVal clip As System.Drawing.Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
		If graphVar > -1 Then 'if there is a graph variable
			If graphVar < mygraph.numch Then
				name = mygraph.ch(graphVar).ext.name.ToLower
				If extd.mode = 1 Then
					If name = cfromSID(1280486635) Then 'if I/p mode look for gain label
						parselabel(d.dat.ch(8).PGainLabel)
					ElseIf name = cfromSID(1280486609) Then
						parselabel(d.dat.ch(9).PGainLabel)
					End If
				Else
					parselabel(0)
				End If
			Else
				name = String.Empty
			End If
		End If
		' Geometry is recomputed on every update so the needle angles follow the current scrP
		' points.
		MyBase._updateRect(clip, recurse)
		calcConst() 'calculate offsets for when display changes
		updateclicker()
	End Function

	''' <summary>
	''' Maps v from -swp..swp onto 0..1. With swp 0.2, v -0.2 gives 0, 0 gives 0.5 and 0.2 gives 1.
	''' </summary>
	Private Function sweepFraction(ByVal v As Double) As Double
		Return (v + swp) / (2 * swp)
	End Function

	''' <summary>
	''' Returns the top-left corner for text of size stz so it sits outside the point at radius
	''' cfgX. That point is the center minus the cos/sin offset, so callers pass the angle pointing
	''' from the point back to the center.
	''' </summary>
	Protected Function angle2startpoint(ByVal valuerad As Double, ByVal stz As System.Drawing.SizeF) As Point
		Dim x As Double
		Dim r As Integer = cfgX
		x = Math.Cos(valuerad)
		Dim y As Double = Math.Sin(valuerad)
		' Within swp of an axis the text slides by sweepFraction instead of jumping between
		' corners.
		If y > 0 And Math.Abs(x) < swp Then
			Return New Point(CInt(centX - r * 0.9 * x - sweepFraction(x) * stz.Width), CInt(centY - r * y * 1.04 - stz.Height))
		End If
		If y < 0 And Math.Abs(x) < swp Then
			Return New Point(CInt(centX - r * 0.9 * x - sweepFraction(x) * stz.Width), CInt(centY - r * 1.04 * y))
		End If
		If x < 0 And Math.Abs(y) < swp Then
			Return New Point(CInt(centX - r * x), CInt(centY - r * y - sweepFraction(y) * stz.Height))
		End If
		If x > 0 And Math.Abs(y) < swp Then
			Return New Point(CInt(centX - r * x - stz.Width), CInt(centY - r * y - sweepFraction(y) * stz.Height))
		End If
		If x > 0 And y > 0 Then
			Return New Point(CInt(centX - r * x - stz.Width), CInt(centY - r * y - stz.Height))
		End If
		If x > 0 And y < 0 Then
			Return New Point(CInt(centX - r * x - stz.Width), CInt(centY - r * y))
		End If
		If x < 0 And y > 0 Then
			Return New Point(CInt(centX - r * x), CInt(centY - r * y - stz.Height))
		End If
		Return New Point(CInt(centX - r * x), CInt(centY - r * y))
	End Function

	Public Sub calcConst()
		swp = 0.2
		arrowLength = CInt(Math.Sqrt((scrP(2).X - scrP(0).X) ^ 2 + (scrP(2).Y - scrP(0).Y) ^ 2))
		maxRad = Math.Atan2(scrP(2).Y - scrP(1).Y, scrP(2).X - scrP(1).X)
		' Atan2 gives -π..π; maxRad is lifted into 0..2π.
		If maxRad < 0 Then
			maxRad += 2 * Math.PI
		End If
		minRad = Math.Atan2(scrP(2).Y - scrP(0).Y, scrP(2).X - scrP(0).X)
		difRad = maxRad - minRad
		' difRad is kept positive so the sweep always runs upward from minRad. For example minRad
		' 1.0 and maxRad 0.5 give 2π-0.5, about 5.78, and equal ends give a full turn.
		If difRad <= 0 Then
			difRad += 2 * Math.PI
		End If
		If difRad > 2 * Math.PI Then
			difRad -= 2 * Math.PI
		End If
		centX = scrP(2).X
		centY = scrP(2).Y
		' cfgX is relative to the widget's left edge and is the label radius angle2startpoint
		' uses.
		cfgX = scrP(3).X - scrR.Left
		cfgY = scrP(3).Y - scrR.Top
	End Sub

	''' <summary>
	''' Only non-default options are written. Each flag is read back by comparing with the same
	''' value, so a missing attribute means False.
	''' </summary>
	Public Overrides Sub _toXML(ByVal obj As xmlelement2)
		If chcolor Then
			value2XML(obj, cFromSID(1280486623), cFromSID(1280506522))
		End If
		If doexp Then
			value2XML(obj, cFromSID(1280486601), cFromSID(1280506522))
		End If
		If dobetween Then
			value2XML(obj, cFromSID(1280486207), cFromSID(1280506522))
		End If
		If displaymode <> 0 Then
			value2XML(obj, cFromSID(1280496333), [Enum].GetName(GetType(displaymodee), displaymode))
		End If
	End Sub

	Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
		chcolor = CType(elem, XmlElement).GetAttribute(cFromSID(1280486623)) = cFromSID(1280506522)
		Dim s As String = CType(elem, XmlElement).GetAttribute(cFromSID(1280496333))
		' An absent attribute reads as empty and leaves displaymode as it was; a name outside
		' displaymodee makes Enum.Parse throw.
		If s > String.Empty Then
			displaymode = CInt([Enum].Parse(GetType(displaymodee), s))
		End If
		dobetween = CType(elem, XmlElement).GetAttribute(cFromSID(1280486207)) = cFromSID(1280506522)
		doexp = CType(elem, XmlElement).GetAttribute(cFromSID(1280486601)) = cFromSID(1280506522)
	End Sub

	Public Sub drawends(ByVal tgfx As Graphics)
		Dim p As Point
		Dim s As String
		Dim rad As Double
		For i As Integer = 0 To 1
			If i = 0 Then
				s = minV.ToString
				p = scrP(0)
			Else
				s = maxV.ToString
				p = scrP(1)
			End If
			p.X -= scrP(2).X
			p.Y -= scrP(2).Y
			' Angle from the end point toward the center, the same convention as calcConst and
			' movearrow.
			rad = Math.Atan2(-p.Y, -p.X)
			Dim sz As SizeF = Globals.globalgfx.MeasureString(s, fontP, 1000)
			p = angle2startpoint(rad, sz)
			tgfx.DrawString(s, fontP, Brushes.Black, p)
		Next
	End Sub

	''' <summary>
	''' Sets outrad to the needle angle and returns -1. Returns v unchanged, without setting outrad,
	''' when v is more than 10% outside the end labels. While dragging with chk False only the angle
	''' is set and no labels are drawn.
	''' </summary>
	Private function _r_(byval v as double, byval chk as boolean, byval gfx as graphics, ByRef outrad As Double) As Double
		If (extd.indrag Is Me Or newrad) AndAlso Not chk Then ' we want to drag the value out to show exact function
			outrad = dragRad
			newrad = False
			Return -1
		End If

		Dim i As Integer, j As Integer, bs As Brush, tfx As Double
		'1st find out which label is closest
		If Not dobetween Then
			If extd.indrag Is Me Or newrad Then ' this is not a real change of the value, so find the closest label
				' Drag fraction scaled to a label index and clamped; halfway with nlabels 4 gives
				' 2.
				i = vpwidget.globals.inrange((dragRad - minRad) / difRad * nlabels, 0, labv.Length - 1)
				'now we know which label is closest check if you need to setvalue
				tfx = v / labv(i)
				' The value is only rewritten when it is more than 10% off the chosen label.
				If tfx < 0.9 Or tfx > 1.1 Then
					setFunc(varp, labv(i).ToString)
				End If
				outrad = dragRad
				newrad = False
			Else 'this is a real change, so adjust because of finite number of readings between zero and 360
				If v < labv(0) * 0.9 Or v > 1.1 * labv(nlabels) Then
                    Return v
                End If

                ' Picks the first label above 0.9·v; labels 1, 2, 5 with v 2.2 give index 1.
                v *= 0.9
				i = 0
                For j = 0 To nlabels
                    If v < labv(j) Then
                        i = j
                        Exit For
                    End If
                Next j
                ' Labels sit at equal angles; nlabels 4 and i 1 give minRad + difRad/4.
                outrad = CDbl(i) / nlabels * difRad + minRad
            End If

			'now draw (or redraw) the labels
            For j = 0 To nlabels
                If j = i Then
                    bs = New SolidBrush(Color.FromArgb(&HFFAA2222))
                Else
                    bs = Brushes.Black
                End If
                gfx.DrawString(labels(j), fontP, bs, arrowpts(j))
                If j = i Then bs.Dispose()
            Next
						
		Else 'if values are between labels, then this procedure is slightly more complicated.
			' Log scale from the first to the last label, so both must be positive. Labels 1 and
			' 100 with v 10 put the needle halfway.
			Dim a As Double, b As Double, c As Double, d As Double, e As Double, f As Double
			a = labv(0)
			b = labv(labv.Length - 1)
			d = Math.Log10(a)
			c = Math.Log10(b)
			
			'draw the labels here
			For j = 0 To nlabels
				gfx.DrawString(labels(j), fontP, Brushes.Black,arrowpts(j))
			Next
			e = (Math.Log10(v) - d) / (c - d)
			outrad = e * difRad + minRad

			If extd.indrag Is Me Or newrad Then 'value has been changed by dragging
				f = (dragRad - minRad) / difRad ' 'normalized radius (0-1)
				tfx = (f) * (c - d) + d 'get value from normalized radius (0-1)
				tfx =  Math.Pow(10, tfx)
				' The comparison is strict, so a drag never sets a value at or beyond the end
				' labels.
				If tfx > a And tfx < b Then
					setFunc(varp, tfx.ToString)
					outrad = dragRad
				End If
				newrad = False
			End If
		End If
		Return -1
	End Function
	
	''' <summary>
	''' For example π gives 180.
	''' </summary>
	Public Function r2d(byval v As Double) As Double
		Return v / Math.PI * 180
	End Function

	Public Sub movearrow(byval p As Point)
		Dim rad As Double
		p.X -= scrP(2).X
		p.Y -= scrP(2).Y
		rad = Math.Atan2(-p.Y, -p.X)
		' Angles below minRad are lifted by 2π so sweeps crossing the -π/π seam still compare in
		' order.
		If rad < minRad AndAlso rad + 2 * Math.PI > minRad Then
			rad += 2 * Math.PI
		End If
		' Points outside the sweep are ignored. Within 0.1 rad of an end the needle snaps to that
		' end, and newrad makes the next _r_ use dragRad.
		If rad <> dragRad AndAlso rad > minRad AndAlso rad < minRad + difRad Then
			newrad = True
			If rad - minRad < 0.1 Then rad = minRad
			If minRad + difRad - rad < 0.1 Then rad = minRad + difRad

			dragRad = rad
			extd.updatel.add(Me)
		End If
    End Sub

    Public Overrides Function _doMove(ByVal p As Point) As vpwidget.moveres
        ' The base result wins; otherwise the hand cursor shows over the needle head or any
        ' clicker rectangle.
        Dim mr As vpwidget.moveres = MyBase._doMove(p)
        If mr IsNot Nothing Then Return mr
        If arrowhead.contains(p) Then Return New moveres(Cursors.Hand, Me, 1)
        If clicker IsNot Nothing Then
            Dim cc As Rectangle
            For Each cc In clicker 'check for value increase/decrease 
                If cc.contains(p) Then Return New moveres(Cursors.Hand, Me, 1)
            Next
        End If
        Return Nothing
    End Function
	

    Public Overrides Sub _doclick(ByVal p As Point)
        movearrow(p)
    End Sub

    Public Overrides Function _doDrag(ByVal cp As Point, ByVal CurP As Point, ByVal difs As Size) As System.Windows.Forms.Cursor
        movearrow(cp)
        Return Cursors.Hand
    End Function

End Class
