Imports vpwidget

Partial Public Class dialsV
	''' <summary>
	''' Places the labels round the dial, at equal angles from minRad to maxRad outside the label
	''' radius, and makes each label a clicker: clicking it turns the needle to it.
	''' </summary>
	Public Sub updateclicker()
		If labels Is Nothing OrElse labels.Length = 0 OrElse fontP Is Nothing Then
			clicker = Nothing
			Return
		End If
		ReDim arrowpts(labels.Length - 1)
		ReDim clicker(labels.Length - 1)
		For j As Integer = 0 To labels.Length - 1
			Dim rad As Double = minRad + If(nlabels > 0, j / nlabels, 0) * difRad
			Dim sz As SizeF = Globals.globalgfx.MeasureString(labels(j), fontP, 1000)
			arrowpts(j) = angle2startpoint(rad, sz)
			clicker(j) = New Rectangle(arrowpts(j), sz.ToSize)
		Next
	End Sub

	''' <summary>
	''' Draws the needle from the centre to the value's angle (the labels are drawn with it, by
	''' _r_) and keeps its head, which can be dragged, in arrowhead.
	''' </summary>
	Protected Sub drawknob(ByVal tgfx As Graphics, ByVal fg As Boolean)
		If arrowpts Is Nothing OrElse labv.Length = 0 Then Return
		Dim v As Double = If(getFunc Is Nothing, value, vpwidget.globals.val(CStr(getFunc(varp, 2))))
		Dim rad As Double = minRad
		_r_(v, False, tgfx, rad)
		Dim tip As New Point(CInt(centX - arrowLength * Math.Cos(rad)), CInt(centY - arrowLength * Math.Sin(rad)))
		Using p As New Pen(colorP, 3)
			tgfx.DrawLine(p, centX, centY, tip.X, tip.Y)
		End Using
		arrowhead = New Rectangle(tip.X - 6, tip.Y - 6, 12, 12)
	End Sub
End Class
