' Displays the camera frame held by the shared OpenCVBgnd object registered in extd.obj, reads and
' writes its settings, and overlays tracking and probe information. _frcfg pushes configuration
' into that object and asks its loaded GUI to reapply it, while _tocfg saves only values that
' differ from defaults. Each paint copies the current frame into the object's bitmap, decodes the
' tracked position from outV(0) to draw a trail and box, and in the full layout shows pixel values
' and row and column profiles under the probe. _frcfg assumes the object is registered; the other
' members check first.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports vpwidget

Public Class videoV
  Inherits wc
  ''' <summary>
  ''' Mode names accepted by the config; _frcfg parses the lower-cased text into this enum and
  ''' stores its position (source is 0, circle is 4) in cvmode.
  ''' </summary>
  Enum videoe
    source
    edge
    face
    color
    circle
  End Enum

  ''' <summary>
  ''' When set, the probe stays at probePos instead of following the cursor.
  ''' </summary>
  Dim holdPos As Boolean
  Dim probePos As System.Drawing.Point
  Dim pinnedBuf1 As GCHandle
  Dim pinnedBuf2 As GCHandle
  Dim probeCol, probeRow As Integer
  Dim trailCount As Integer
  ''' <summary>
  ''' Room for 201 trail points (indices 0 to 200); trailCount says how many are valid.
  ''' </summary>
  Dim trail(200) As Point
  Dim markers(15) As Point
  Dim started As Boolean = False
  ''' <summary>
  ''' Tone settings start from the pd defaults, and _tocfg compares against the same defaults.
  ''' </summary>
  Dim brightness As Double = val(pd.brightness)
  Dim contrast As Double = val(pd.contrast)
  Dim gamma As Double = val(pd.gamma)
  Dim showBox As Boolean
  Dim showTrail As Boolean
  Dim showInfo As Boolean
  Public Sub New()
    MyBase.New(ag.co(1280496342), ag.co(1280499256), _
    ag.co(1280499236), False, False)
    ' Builds the lookup table from the default tone settings as soon as the widget exists.
    dogamma()
  End Sub
  Public Overrides Sub _del()
    ' Stops the object's display before freeing any pinned buffers; a failure while freeing is
    ' only traced.
    If extd.obj.ContainsKey(ag.co(1280462983)) Then
      CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd).nodisplay()
      Try

        If pinnedBuf1.IsAllocated Then
          pinnedBuf1.Free()
        End If
        If pinnedBuf2.IsAllocated Then
          pinnedBuf2.Free()
        End If

      Catch
        Tracer(ag.co(1280496383), 0)
      End Try
    End If
  End Sub
  Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
    MyBase._fromXML(elem)
  End Sub

  Public Overrides Sub _frcfg(ByVal s As System.Collections.Generic.Dictionary(Of String, String))
    Dim mag As OpenCVBgnd = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd)
    Dim k As KeyValuePair(Of String, String)
    Dim str As String
    Dim ss() As String
    Dim chname As String
    Dim i As Integer
    Dim stqq As String
    ' Both channel lists are rebuilt from scratch, so a config without these keys leaves them
    ' empty.
    mag.lch.Clear()
    mag.inch.Clear()
    For Each k In s
      Select Case k.Key
        Case ag.co(1280496322)
          brightness = val(k.Value)
        Case ag.co(1280504107)
          contrast = val(k.Value)
        Case ag.co(1280504084)
          gamma = val(k.Value)
        Case ag.co(1280496333)
          ' Enum.Parse throws on a name that is not a videoe member; a parsed value outside
          ' 0..cvmax falls back to 0.
          i = CType([Enum].Parse(GetType(videoe), k.Value.ToLower), Integer)
          If i < 0 Or i > mag.cvmax Then
            i = 0
          End If
          ' samecfg is cleared only when the mode really changes; the same holds for samesrc and
          ' the source below.
          If i <> mag.cvmode Then
            mag.samecfg = False
          End If
          mag.cvmode = i
        Case ag.co(1280470008)  ' webcam source 
          str = k.Value
          If str <> mag.source Then
            mag.source = str
            mag.samesrc = False
          End If
        Case ag.co(1280495930)
          ' Each parenthesised name is resolved through d.dat.lookup and appended in order; a
          ' repeated name is appended again.
          ss = d.cfg.unparens(k.Value)
          For i = 0 To ss.Length - 1
            chname = ss(i)
            mag.lch.Add(d.dat.lookup(chname, True))
          Next
        Case ag.co(1280506098)
          ss = d.cfg.unparens(k.Value)
          For i = 0 To ss.Length - 1
            stqq = ss(i)
            mag.inch.Add(d.dat.lookup(stqq, True))
          Next

      End Select
    Next
    ' A loaded videoGUI reapplies the new settings at once.
    If mag.loaded IsNot Nothing Then
      mag.loaded.docfg()
    End If
    mag = Nothing
  End Sub

  ''' <summary>
  ''' Fills the 16-entry table OpenCVBgnd.picv with a gamma curve running from contrast at j=0 to
  ''' brightness at j=15.
  ''' </summary>
  Public Sub dogamma()
    Dim j As Integer
    For j = 0 To 15
      ' Example: contrast 0, brightness 255, gamma 2 at j=5 gives 255 * (1/3)^2 = 28.3, so 28;
      ' CByte throws if the result leaves 0..255.
      Dim g As Integer = CInt(contrast + (brightness - contrast) * ((j / 15) ^ gamma))
      ' picv is shared through the type, not per widget, and is written only while the background
      ' object is registered.
      If extd.obj.ContainsKey(ag.co(1280462983)) Then
        OpenCVBgnd.picv(j) = CByte(g)
      End If
    Next
  End Sub
  ''' <summary>
  ''' Stores the entry under a fixed key, ignoring the name passed in, and returns Nothing on every
  ''' path; an empty map removes the entry.
  ''' </summary>
  Public Overrides Function _tocfg(ByVal name As String) As String
    If Not extd.obj.ContainsKey(ag.co(1280462983)) Then
      Return Nothing
    End If
    Dim mag As OpenCVBgnd = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd)
    name = ag.co(1280496342)

    Dim map As New Dictionary(Of String, String)
    Dim ss As List(Of String)

    If Me.brightness <> val(pd.brightness) Then
      map(ag.co(1280496322)) = brightness.ToString
    End If

    If Me.contrast <> val(pd.contrast) Then
      map(ag.co(1280504107)) = contrast.ToString
    End If

    If Me.gamma <> val(pd.gamma) Then
      map(ag.co(1280504084)) = gamma.ToString
    End If

    ' The source mode is the default and is not written; other modes are saved by enum name, which
    ' _frcfg parses back.
    If mag.cvmode <> videoe.source Then
      map(ag.co(1280496333)) = CType(mag.cvmode, videoe).ToString
    End If

    If mag.source <> String.Empty AndAlso mag.source <> ag.co(1280495909) Then
      map(ag.co(1280470008)) = mag.source
    End If

    ' One list serves both channel sets and is cleared in between so names do not carry over.
    ss = New List(Of String)
    ss.Clear()
    For Each ic As extch In mag.lch
      ss.Add(ic.name)
    Next
    If ss.Count > 0 Then
      map(ag.co(1280495930)) = extd.list2str(ss)
    End If

    ss.Clear()
    For Each ic As extch In mag.inch
      ss.Add(ic.name)
    Next
    If ss.Count > 0 Then
      map(ag.co(1280506098)) = extd.list2str(ss)
    End If


    If map.Count = 0 Then
      d.cfg.remove(name)
    Else
      d.cfg.setEntry(name, map)
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Turns a screen point inside the image rectangle scrP(0)-scrP(1) into a pixel column (ret) and
  ''' row (ang); outside it returns False and leaves both unchanged.
  ''' </summary>
  Private Function mapToImage(ByVal width As Integer, ByVal height As Integer, ByVal xx As Integer, ByVal yy As Integer, ByRef ret As Integer, ByRef ang As Integer) As Boolean

    If xx < scrP(0).X OrElse xx > scrP(1).X OrElse _
       yy < scrP(0).Y OrElse yy > scrP(1).Y Then
      Return False
    End If
    ' Example: image 160 wide drawn from x=100 to x=420; xx=260 gives 160*160\320 = 80, and xx=420
    ' gives 160, clamped to 159.
    ret = Math.Min(width - 1, (xx - scrP(0).X) * width \ (scrP(1).X - scrP(0).X))
    ang = Math.Min(height - 1, (yy - scrP(0).Y) * height \ (scrP(1).Y - scrP(0).Y))
    Return True
  End Function


  Public Overrides Function _doMove(ByVal p As Point) As moveres
    ' The base widget's move handling wins; otherwise any point in scrR claims the move with the
    ' default cursor.
    Dim mr As moveres = MyBase._doMove(p)
    If mr IsNot Nothing Then
      Return mr
    End If
    If Not scrR.Contains(p) Then
      Return Nothing
    End If

    Return New moveres(Cursors.Default, Me, 1)
  End Function

  Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)

    ' Only the full layout (more than three points) has the check circles; a hit on either ends
    ' handling, and any other click toggles holdPos.
    If npts > 3 Then
      If CheckCircle.hit(scrP(10).X, scrP(10).Y, 12, p, showTrail) Then
        Return
      End If
      If CheckCircle.hit(scrP(11).X, scrP(11).Y, 12, p, showBox) Then
        Return
      End If
      holdPos = Not holdPos
    End If
  End Sub

  Public Overrides Function gettooltip(ByVal x As Integer, ByVal y As Integer) As String
    ' The tooltip is given only in the compact layout; the full layout draws probe text on the
    ' widget instead.
    If npts > 2 Then
      Return String.Empty
    End If
    Dim xx As Integer
    Dim yy As Integer
    If extd.obj.ContainsKey(ag.co(1280462983)) Then    ' not null 
      Dim mag As OpenCVBgnd = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd)

      If mapToImage(mag.propF.width, mag.propF.height, x, y, xx, yy) Then
        Return String.Format(ag.co(1280495901), xx, yy, _
        mag.propF.getval(xx, yy))
      End If

      mag = Nothing
    End If
    Return String.Empty
  End Function

  Public Overrides Sub _Paintimg(ByVal gfx As Graphics)
    ' Nothing is drawn while this control is selected for editing in the enlarged view.
    If extd.bigr AndAlso _
       extd.editing AndAlso _
       extd.ctrll.Contains(Me) Then
      Return
    End If


    ' Baselines for the two profile plots, one pixel below scrP(3) and scrP(5), then the trail and
    ' box toggles.
    If npts > 2 Then
      gfx.DrawLine(Pens.Black, scrP(2).X, scrP(3).Y + 1, scrP(3).X, scrP(3).Y + 1)
      gfx.DrawLine(Pens.Black, scrP(2).X, scrP(5).Y + 1, scrP(3).X, scrP(5).Y + 1)

      CheckCircle.drawct(gfx, showTrail, Brushes.Yellow, scrP(10).X, scrP(10).Y, 12, ag.co(1280495991), fontP)
      CheckCircle.drawct(gfx, showBox, Brushes.Red, scrP(11).X, scrP(11).Y, 12, ag.co(1280495983), fontP)
    End If
  End Sub
  Public Overrides Sub _PaintImgF(ByVal gfx As Graphics)
    Dim i As Integer, j As Integer, k As Integer
    Dim srrr As Rectangle
    Dim sssr As Rectangle
    Dim yo() As Byte
    Try
      If Not extd.obj.ContainsKey(ag.co(1280462983)) Then    ' not null 
        Return
      End If
      Dim mag As OpenCVBgnd
      Try
        mag = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd)
        srrr = New Rectangle(scrP(0).X, scrP(0).Y, _
                scrP(1).X - scrP(0).X, scrP(1).Y - scrP(0).Y)
        ' Zero width means no frame yet, so a message is drawn in place of the image.
        If mag.propF.width = 0 Then
          gfx.DrawString(ag.co(1280495936), _
          Me.fontP, Brushes.Red, scrP(0).X, scrP(0).Y)
          Return
        End If
        sssr = New Rectangle(0, 0, mag.propF.width, mag.propF.height)
        ' Frames are copied only from a 240-wide capture in unmanaged memory or, in mono mode,
        ' from the managed buffer; otherwise no image is drawn this time.
        If CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd).dp.width = 240 Then
          Try
            ' Copy errors are swallowed, but Finally unlocks the bitmap before DrawImage uses it.
            mag.propF.bm_bytes.LockBitmap()
            Marshal.Copy(CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd).dp.imagedata, _
                         mag.propF.bm_bytes.ImageBytes, 0, 144000)
          Catch
          Finally
            mag.propF.bm_bytes.UnlockBitmap()
          End Try


          gfx.DrawImage(mag.propF.bm, srrr, sssr, GraphicsUnit.Pixel)
        ElseIf extd.mono Then
          Try
            mag.propF.bm_bytes.LockBitmap()

            yo = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd).propF.id
            Array.Copy(yo, mag.propF.bm_bytes.ImageBytes, 144000)
          Catch
          Finally
            mag.propF.bm_bytes.UnlockBitmap()
          End Try
          gfx.DrawImage(mag.propF.bm, srrr, sssr, GraphicsUnit.Pixel)
        End If
        mag = Nothing

      Catch ex As Exception
        ' Frame errors are wrapped in vpex; the outer handler rethrows a vpex as is, so it is not
        ' wrapped twice.
        Throw New vpex(ag.co(1280496052), ex, ag.co(1280496029))
      End Try

      i = 0
      j = 0
      Dim mag1 As OpenCVBgnd = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd)
      ' outV(0) packs the tracked box: bits 0-9 x and 10-19 y in 1024ths of the image, bits 20-25
      ' half-width and 26-31 half-height in 64ths.
      k = mag1.outV(0)
      Dim x As Integer = k And 1023
      k = k >> 10
      Dim y As Integer = k And 1023
      k = k >> 10
      Dim wd As Integer = k And 63
      k = k >> 6
      Dim ht As Integer = k And 63
      k = k >> 6
      If npts > 2 Then
        gfx.DrawString(String.Format(ag.co(1280496008), x, y, wd, ht), fontP, br, scrP(9))
      End If

      Dim sx1s As Integer = wd
      ' Example: image drawn 320 wide from x=100; x=512 maps to 100+320*512\1024 = 260, and wd=8
      ' maps to 320*8\64 = 40, an 80-pixel-wide box.
      x = scrP(0).X + (scrP(1).X - scrP(0).X) * x \ 1024
      y = scrP(0).Y + (scrP(1).Y - scrP(0).Y) * y \ 1024
      wd = ((scrP(1).X - scrP(0).X) * wd) \ 64
      ht = ((scrP(1).Y - scrP(0).Y) * ht) \ 64
      If showTrail Then
        ' A point is added only when it lies more than 5 px (Manhattan distance) from the last
        ' one; once 201 are stored, the trail restarts empty.
        If trailCount > 200 Then
          trailCount = 0
        ElseIf (trailCount = 0) OrElse (Math.Abs(trail(trailCount - 1).X - x) + Math.Abs(trail(trailCount - 1).Y - y)) > 5 Then
          trail(trailCount).X = x
          trail(trailCount).Y = y
          trailCount += 1
        End If
        For i = 0 To trailCount - 2
          gfx.DrawLine(Pens.Yellow, trail(i), trail(i + 1))
        Next
      Else
        ' Turning the trail off discards it, so turning it back on starts fresh.
        trailCount = 0
      End If
      If showBox Then
        ' The box spans twice the half-size around the centre, at least 2 px each way.
        gfx.DrawRectangle(Pens.Red, x - wd, y - ht, Math.Max(2, wd * 2), Math.Max(2, ht * 2))
      End If


      If npts > 2 Then

        Dim mag2 As OpenCVBgnd = CType(extd.obj.item(ag.co(1280462983)), OpenCVBgnd)

        ' The probe shows while the cursor hovers here or the position is held; only an unheld
        ' hover moves it.
        If extd.hovctrl Is Me Or holdPos Then
          If (extd.hovctrl Is Me) And holdPos = False Then
            probePos = extd.curpos
          End If
          If mapToImage(mag2.propF.width, mag2.propF.height, probePos.X, probePos.Y, probeCol, probeRow) Then
            Dim pt As New Point(scrP(11).X, scrP(11).Y + Me.fontP.Height)
            Try
              ' With HSV data three lines of row and pixel values are drawn, otherwise getval's
              ' text; an indexing error just skips the text.
              If mag2.propF.hashsv Then
                gfx.DrawString(String.Format(ag.co(1280496109), mag2.propF.rowd(probeRow).bi, mag2.propF.rowd(probeRow).bq, mag2.propF.rowd(probeRow).cold(probeCol).ci, mag2.propF.rowd(probeRow).cold(probeCol).cq), _
                         Me.fontP, Me.br, pt)
                pt.Y += Me.fontP.Height
                gfx.DrawString(String.Format(ag.co(1280495665), mag2.propF.rowd(probeRow).cold(probeCol).r, mag2.propF.rowd(probeRow).cold(probeCol).g, mag2.propF.rowd(probeRow).cold(probeCol).b), _
                         Me.fontP, Me.br, pt)
                pt.Y += Me.fontP.Height
                gfx.DrawString(String.Format(ag.co(1280495659), mag2.propF.rowd(probeRow).cold(probeCol).l, mag2.propF.rowd(probeRow).cold(probeCol).i, mag2.propF.rowd(probeRow).cold(probeCol).q, mag2.propF.rowd(probeRow).cold(probeCol).pd), _
                         Me.fontP, Me.br, pt)
              Else
                gfx.DrawString(mag2.propF.getval(probeCol, probeRow), _
                         Me.fontP, Me.br, pt)

              End If
            Catch
            End Try


            ' Each profile has sx1+1 points, one per pixel across the plot width.
            Dim sx1 As Integer = scrP(3).X - scrP(2).X
            Dim ptsr((sx1)) As Point
            Dim ptsg((sx1)) As Point
            Dim ptsb((sx1)) As Point
            gfx.DrawString(ag.co(1280495620) + CStr(probeRow), Me.fontP, Me.br, scrP(4))
            gfx.DrawString(ag.co(1280495741) + CStr(probeCol), Me.fontP, Me.br, scrP(2))
            If mag2.propF.hascol Then
              For i = 0 To sx1
                ' Spreads the image across the plot: i=0 gives 0, i=sx1 gives width-1; e.g. width
                ' 320, sx1 100, i=50 gives 50*319\100 = 159.
                j = (i * (mag2.propF.width - 1)) \ sx1
                ' Values are divided by 8 and drawn upward from the baseline, so 255 rises 31 px.
                ptsr(i).Y = scrP(5).Y - mag2.propF.rowd(probeRow).cold(j).r \ 8
                ptsr(i).X = scrP(2).X + i

                ptsg(i).Y = scrP(5).Y - mag2.propF.rowd(probeRow).cold(j).g \ 8
                ptsg(i).X = scrP(2).X + i

                ptsb(i).Y = scrP(5).Y - mag2.propF.rowd(probeRow).cold(j).b \ 8
                ptsb(i).X = scrP(2).X + i
              Next
              gfx.DrawLines(Pens.Red, ptsr)
              gfx.DrawLines(Pens.Green, ptsg)
              gfx.DrawLines(Pens.Blue, ptsb)
              ' The column profile samples down the rows, reuses the X positions set above and
              ' sits on the scrP(3) baseline.
              For i = 0 To sx1
                j = (i * (mag2.propF.height - 1)) \ sx1
                ptsr(i).Y = scrP(3).Y - mag2.propF.rowd(j).cold(probeCol).r \ 8
                ptsg(i).Y = scrP(3).Y - mag2.propF.rowd(j).cold(probeCol).g \ 8
                ptsb(i).Y = scrP(3).Y - mag2.propF.rowd(j).cold(probeCol).b \ 8
              Next
              gfx.DrawLines(Pens.Red, ptsr)
              gfx.DrawLines(Pens.Green, ptsg)
              gfx.DrawLines(Pens.Blue, ptsb)
            Else
              ' Without colour data only the r component is plotted, in blue, for both profiles.
              For i = 0 To sx1
                j = (i * (mag2.propF.width - 1)) \ sx1
                ptsb(i).Y = scrP(5).Y - mag2.propF.rowd(probeRow).cold(j).r \ 8
                ptsb(i).X = scrP(2).X + i
              Next
              gfx.DrawLines(Pens.Blue, ptsb)
              For i = 0 To sx1
                j = (i * (mag2.propF.height - 1)) \ sx1
                ptsb(i).Y = scrP(3).Y - mag2.propF.rowd(j).cold(probeCol).r \ 8
              Next
              gfx.DrawLines(Pens.Blue, ptsb)
            End If

            ' Dotted white crosshair through the probe point across the whole image.
            Dim pa As New Pen(Color.White)
            pa.DashStyle = Drawing2D.DashStyle.Dot
            gfx.DrawLine(pa, probePos.X, scrP(0).Y, probePos.X, scrP(1).Y)
            gfx.DrawLine(pa, scrP(0).X, probePos.Y, scrP(1).X, probePos.Y)
            pa.Dispose()
            gfx.DrawString(String.Format(ag.co(1280495702), probeCol, probeRow), Me.fontP, Me.br, scrP(8))
          End If
        End If
        mag2 = Nothing
      End If
      mag1 = Nothing
    Catch svx As vpex
      Throw svx
    Catch vsvex As Exception
      Throw New vpex(ag.co(1280495695), vsvex, ag.co(1280496029))
    End Try


  End Sub
End Class
