' Converts a requested volts-per-division setting into a scaler code and per-channel calibration
' maps for a two-channel scope, and drives and draws a Propeller-based robot brick. In
' propscopeadc, doeeprom copies the EEPROM image into mpscope.cfg and fills the calibration slots
' that adjustDac and hwadjust read. changetab and scale set channel 8's unit and the gain
' multipliers. setvert uses those multipliers to pick the nearest supported step, records its code
' in curscalercfg and rebuilds the display map through adjustDac. hwadjust separately rebuilds the
' channel maps from a hardware configuration word. In propsimc, connect compiles, loads and links
' a program over a candidate port; the motion, color and sound commands then go through setvar's
' four-word write, and paint renders channel values for the selected hardware layout.
Imports System.Drawing
Imports System.Windows.Forms
Imports vpwidget

Public Class propscopeadc
  ''' <summary>
  ''' Per-channel calibration slots indexed by scaler code. Only codes 0, 4, 16 and 20 are created,
  ''' in the constructor, and doeeprom fills them, so any other index is Nothing.
  ''' </summary>
  Dim cfg(1, 20) As scalerc
  ''' <summary>
  ''' Maps each supported volts-per-division step to the scaler code that setvert stores in
  ''' curscalercfg; for example, 5 maps to 17.
  ''' </summary>
  Dim dBitmap As Dictionary(Of Double, Integer)

  Public curscalercfg(1) As Integer 'current scaler cfg for the given channels
  Public cntpdiv(1) As Double ' current count per div
  ''' <summary>
  ''' mulval scales the channel gain and mullabel scales the displayed gain label; changetab sets
  ''' both through scale.
  ''' </summary>
  Public mulval As Double = 1 'user requested value
  Public mullabel As Double = 1 ' last set value
  ''' <summary>
  ''' Last masked configuration word applied by hwadjust; setvert sets it to -1 so the next hwadjust
  ''' call always rebuilds the maps.
  ''' </summary>
  Private lastadjust As Integer

  Sub New()
    dBitmap = New Dictionary(Of Double, Integer)
    Dim s As String = _
     "0.1=0, " + _
     "0.2=8, " + _
     "0.5=16, " + _
     "1=1, " + _
     "2=9, " + _
     "5=17, " + _
     "10=2, " + _
     "20=10, " + _
     "50=18"
    Dim p() As String
    Dim m As String
    ' Split() with no arguments breaks on whitespace, so each token is a "key=code," pair whose
    ' code part still carries the trailing comma into vali.
    For Each m In s.Split()
      p = m.Split("="c)
      Me.dBitmap(val(p(0))) = vali(p(1))
    Next

    'channel 
    For cc As Integer = 0 To 1
      ' Only the four slots that doeeprom and hwadjust use are created for each channel.
      cfg(cc, 0) = New scalerc
      cfg(cc, 4) = New scalerc
      cfg(cc, 16) = New scalerc
      cfg(cc, 20) = New scalerc
    Next
  End Sub

  Public Overloads Sub changetab(ByVal t As String)
    With d.dat
      ' Channel 8 is written in scale, so nothing changes unless the data holds more than eight
      ' channels.
      If .numCh > 8 Then
        Select Case t
          Case CStr("Dac")
            scale(100, 100, CStr("o/Vi"), CStr("0.##"))
          Case CStr("Vvariable")
            ' Vvariable labels with 100 but scales the gain by 75.
            scale(100, 75, CStr("o/Vvar"), CStr("0.##"))
          Case Else
            scale(1, 1, CStr("mV"), CStr("0"))
        End Select
      End If
    End With

  End Sub

  Public Overloads Sub finishtab()
    ' Each guard returns silently while the graph or its two channels are not yet built.
    If extd.framegraph Is Nothing Then Return
    With extd.framegraph
      If .ch Is Nothing Then Return
      If .ch.Count < 2 Then Return
      .ch(0).cntPdiv = cntpdiv(0)
      .ch(1).cntPdiv = cntpdiv(1)
      ' Reapplies the stored channel 0 setting so the scaler code and maps follow the current
      ' multipliers.
      Me.setvert(0, My.Settings.pvert1)
    End With
  End Sub

  Public Sub scale(ByVal _mullabel As Double, ByVal _mulval As Double, ByVal ext As String, ByVal fmt As String)
    With d.dat
      .ch(8).unit = ext
      .ch(8).units = fmt
    End With

    ' Only a change of multiplier rescales the stored slider value by the new mulval over the old
    ' one; for example, going from 1 to 75 turns a saved "2" into "150".
    If mulval <> _mulval Or _mullabel <> mullabel Then
      mullabel = _mullabel
      'recompute slider value
      My.Settings.pvert1 = (val(My.Settings.pvert1) / mulval * _mulval).ToString
      mulval = _mulval
    End If

  End Sub

  Public Overloads Sub setvert(ByVal varp As Integer, ByVal vPerDiv As String)
    Try
      Dim gM As graphV = extd.framegraph


      If gM.ch.Count <= varp Then Return

      Dim pgain As Double
      ' Channel 0 uses cb.pgain1 and data channel 8, and channel 1 uses cb.pgain2 and channel 9.
      ' pgain ends up holding the label gain (times mullabel), and the range lookup below divides
      ' by that.
      If varp = 0 Then
        pgain = cb.pgain1 * mulval
        d.dat.ch(8).pgain = pgain
        pgain = cb.pgain1 * mullabel
        d.dat.ch(8).pgainLabel = pgain
      ElseIf varp = 1 Then
        pgain = cb.pgain2 * mulval
        d.dat.ch(9).pgain = pgain
        pgain = cb.pgain2 * mullabel
        d.dat.ch(9).pgainLabel = pgain
      End If
      Dim toffset As Double
      'compute rest of the values with bitmap
      'get the closest number first number
      Dim cval As Double = Math.Min(Math.Max(0.1, val(vPerDiv) / pgain), 5)
      If dBitmap.ContainsKey(cval) = False Then
        Dim dval As Double
        'look for next nearest
        For Each dval In dBitmap.Keys
          If dval > cval Then
            cval = dval
            Exit For
          End If
        Next
        If dBitmap.ContainsKey(cval) = False Then cval = dval
      End If

      curscalercfg(varp) = dBitmap(cval)

      toffset = cval

      ' The stored counts per division are the chosen step times the label gain.
      toffset *= pgain
      extd.data("voltsPerDiv" & varp.ToString) = toffset
      gM.grmode = 1
      gM.ch(varp).cntPdiv = toffset
      gM.ch(varp).cntmid = 0
      cntpdiv(varp) = toffset
      mpscope.delay = 2
      extd.bigr = True
      ' Rebuilds the display map with the new code before the frame is redrawn.
      Me.adjustDac(varp)
      extd.updateFrame()

      'does the hardware need and upper or lower part reset
      lastadjust = -1
    Catch ex As Exception
      ' Any failure, including a missing graph, is logged with the requested value and otherwise
      ' ignored.
      Tracer(ex.Message & " " & vPerDiv, 1)
    End Try
  End Sub

  ''' <summary>
  ''' create the mapping for the given channel
  ''' </summary>
  ''' <param name="chi">chi adc channel</param>
  Public Sub adjustDac(ByVal chi As Integer)
    Dim cq As Integer


    With extd.framegraph.ch(chi).ext
      ' Dac channels get a 256-entry linear map, chosen by the window dacpos ± dacsize/2. Inside
      ' 0..5 it spans 0 to 4.9 times the gain; otherwise, inside -1.5..1.5, it spans -1.498 to
      ' 1.482 times the gain. A window inside both ranges (position 1, size 1) takes the first;
      ' inside neither, ReDim leaves every entry at zero.
      If .name = "Dac" Then
        ReDim .map(255)
        Dim dacpos = d.dat.ch(3).editValue
        Dim dacsize As Double = d.dat.ch(4).editValue

        If (dacpos - dacsize / 2) >= 0.0 And (dacpos + dacsize / 2) <= 5.0 Then
          For i As Integer = 0 To 255
            .map(i) = (i / 255) * 4.9 * (.pgain)
          Next
        ElseIf (dacpos - dacsize / 2) >= -1.5 And (dacpos + dacsize / 2) <= 1.5 Then
          For i As Integer = 0 To 255
            .map(i) = ((i / 255) * 2.98 - 1.498) * .pgain 'convert to digits
          Next
        End If
      Else
        'determine the number to use 


        ReDim .newmap(1023)
        ' The scaler's bits 4 and 16 pick the calibration slot, as hwadjust takes them (only slots 0, 4,
        ' 16 and 20 exist).
        For cq = 0 To 1023
          ' The codes setvert stores reduce to slot 0 or 16 here; for example, 17 And 20 = 16 and
          ' 9 And 20 = 0.
          .newmap(cq) = Me.cfg(chi, curscalercfg(chi) And 20).map(cq) * .pgain 'add the sub plus conver to digits
        Next
      End If
    End With

  End Sub

  ''' <summary>
  '''   this function will output on the hw the current HW configuration
  ''' if required
  ''' </summary>
  ''' <param name="curcfg">current configuration 0-31 represent</param>
  ''' <remarks></remarks>
  Public Sub hwadjust(ByVal curcfg As Integer)
    
    ' Keeps bits 4, 8, 16 and 32. Channel 0 reads bits 4 and 16 directly, and channel 1 reads bits
    ' 8 and 32 shifted down one place.
    curcfg = curcfg And 60 
    If lastadjust = curcfg Then Return
    ' Recorded before the rebuild, so a call that throws is not repeated for the same word until
    ' setvert resets lastadjust.
    lastadjust = curcfg
    Try

      For i As Integer = 0 To 1
        ' For example, curcfg 40 gives slot 0 for channel 0 (40 And 20) and slot 20 for channel 1
        ' (20 And 20); curcfg 21 gives slots 20 and 0.
        Dim cx As Integer = If(i = 0, lastadjust, lastadjust \ 2) And 20
        'now remap the 
        With d.dat.ch(i + 8)

          If .name = "Dac" Then Continue For  'make sure we don't touch the dac value

          ReDim .map(1023)
          For cp As Integer = 0 To 1023
            .map(cp) = (cfg(i, cx).map(cp)) * .pgain 'add the sub plus conver to digits
          Next
          ' The limits are read from the last and first map entries, not searched for.
          .vmax = .map(1023)
          .vmin = .map(0)
        End With
      Next
    Catch ex As Exception
    End Try

  End Sub

  Public Sub doeeprom(ByVal s As String)
    Dim i, length As Integer
    Dim mstr As String = String.Empty
    length = s.Length - 1
    ' Scans characters 128 to 143, dropping control codes below 0x20; any printable one marks the
    ' board as having a DAC, so s must hold at least 144 characters.
    For i = 128 To 128 + 15
      If asc(s(i)) > &H1F Then mstr += CStr(s(i))
    Next
    extd.hasdac = (mstr > String.Empty)

    ' Copies the whole string into mpscope.cfg, one byte per character, and the slot init calls
    ' below read from that array.
    ReDim mpscope.cfg(length)
    With mpscope
      For i = 0 To length
        .cfg(i) = CByte(asc(s(i)))
      Next

      ' Channel 1 slots. Channel 0 below uses the same gains with each offset raised by 4, and
      ' each channel's slot 20 is built from slots 16, 4 and 0, which are initialized first.
      cfg(1, 0).init(0, .cfg, 4.1, 48, 60, 96)
      cfg(1, 16).init(16, .cfg, 4.1, 24, 36, 104)
      cfg(1, 4).init(4, .cfg, 0.88, 72, 84, 104)
      cfg(1, 20).init(20, cfg(1, 16), cfg(1, 4), cfg(1, 0))

      cfg(0, 0).init(0, .cfg, 4.1, 52, 64, 100)
      cfg(0, 16).init(16, .cfg, 4.1, 28, 40, 108)
      cfg(0, 4).init(4, .cfg, 0.88, 76, 88, 108)
      cfg(0, 20).init(20, cfg(0, 16), cfg(0, 4), cfg(0, 0))

    End With
  End Sub

End Class

Public Class propsimc
  Inherits runC


  ''' <summary>
  ''' Propeller connection created by connect; it is Nothing until then, and paint and every command
  ''' go through it.
  ''' </summary>
  Dim cp As PropellerC

  Sub New()
    MyBase.type = propmodes.propeller
  End Sub

  ''' <summary>
  ''' Draws a bar shaded from black to white by the channel value; with rev, 0..100 is inverted, so
  ''' 40 gives (100-40)*255\100 = 153. Bars sit 35 pixels apart from x 150, and the outline reaches
  ''' 12 pixels lower to hold the value text.
  ''' </summary>
  Private Sub drawbar(ByVal g As Graphics, ByVal ch As Integer, ByVal gpos As Integer, _
                      ByVal ybase As Integer, ByVal font As Font, ByVal rev As Boolean)
    Dim height As Integer = 10
    Dim width As Integer = 30
    Dim xbase As Integer = 150 + gpos * 35

    Dim val As Integer = cp.dat.ch(ch).getint
    Dim cval As Integer = inrange(If(rev = True, (100 - val) * 255 \ 100, val), 0, 255)
    Dim bc As SolidBrush = New SolidBrush(Color.FromArgb(&HFF, cval, cval, cval))
    g.FillRectangle(bc, xbase, ybase, width, height)
    bc.Dispose()
    g.DrawRectangle(Pens.Blue, xbase, ybase, width, height + 12)
    g.DrawString(val.ToString, font, Brushes.Blue, xbase + 5, ybase + 10)

  End Sub

  ''' <summary>
  ''' Draws a needle from (xpos, ypos) along the direction vector picked by gpos, scaled by
  ''' value/200; gpos 2 with value 100 ends at xpos-10, ypos-17. gpos must be 0 to 5.
  ''' </summary>
  Private Sub drawbar(ByVal g As Graphics, ByVal ch As Integer, ByVal gpos As Integer, _
            ByVal xpos As Integer, ByVal ypos As Integer, ByVal font As Font)
    Dim valX() As Integer = {-50, -50, -20, 20, 50, 50}
    Dim valY() As Integer = {5, -15, -35, -35, -15, 5}
    Dim val As Integer
    val = inrange(cp.dat.ch(ch).getint, -1, 200)
    g.DrawLine(Pens.Blue, xpos, ypos, xpos + valX(gpos) * val \ 200, ypos + valY(gpos) * val \ 200)
    g.DrawString(val.ToString, font, Brushes.Blue, xpos + valX(gpos) - 10, ypos + valY(gpos) - 8)
  End Sub

  ''' <summary>
  ''' Draws a hatched bar half the absolute value wide, capped at 200 pixels, so 300 gives 150 and
  ''' 500 gives 200.
  ''' </summary>
  Public Sub drawmic(ByVal g As Graphics, ByVal n As Integer, ByVal f As Font, _
                   ByVal x As Integer, ByVal y As Integer)
    Dim b As Brush
    b = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Horizontal, Color.White, Color.Blue)
    Dim val As Integer = Math.Abs(cp.dat.ch(n).getint)
    g.FillRectangle(b, x + 20, y, Math.Min(200, val \ 2), 20)
    b.Dispose()
    g.DrawString(val.ToString, f, Brushes.Blue, x, y)
  End Sub

  ''' <summary>
  ''' Shows only the absolute value, as text at x 150.
  ''' </summary>
  Private Sub drawbar(ByVal g As Graphics, ByVal ch As Integer, ByVal font As Font, ByVal ypos As Integer)
    Dim val As Integer = Math.Abs(cp.dat.ch(ch).getint)
    g.DrawString(val.ToString, font, Brushes.Blue, 150, ypos)
  End Sub

  ''' <summary>
  ''' Paint the current state of the brick.
  ''' </summary>
  ''' <param name="g">graphic object</param>
  ''' <param name="f">default font</param>
  ''' <remarks></remarks>
  Public Overrides Sub paint(ByVal g As System.Drawing.Graphics, ByVal f As System.Drawing.Font)

    Dim iy As Integer = 0
    Dim n, ix, xbase As Integer
    ix = 6
    xbase = 150
    ' Any drawing error, including cp still being Nothing before connect, is caught and the rest
    ' of the paint is skipped silently.
    Try
      If cp.hw = phw.demo Then
        g.DrawString("Break Controller", f, Brushes.Black, ix, iy)

        For n = 0 To 2
          drawbar(g, n, n, iy, f, True)
        Next
        iy += 30

        g.DrawString("Servos:", f, Brushes.Black, ix, iy)
        For n = 0 To 1
          drawbar(g, 3 + n, n, iy, f, True)
        Next
        iy += 30

        g.DrawString("Touch Sensor", f, Brushes.Black, ix, iy)
        drawmic(g, 5, f, xbase, iy)
        iy += 20

        g.DrawString("Light Sensors:", f, Brushes.Black, ix, iy)
        iy += 40
        For n = 0 To 1
          drawbar(g, 6 + n, 2 + n, 230, iy, f)
        Next

        g.DrawString("Range Sensor", f, Brushes.Black, ix, iy)
        drawbar(g, 12, f, iy)
      ElseIf cp.hw = phw.turboprop Then
        ' Needle position n shows light sensor channel sersv(n), while the servo bars use channels
        ' 0 to 4.
        Dim sersv As Integer() = {9, 8, 6, 7, 10, 11}

        g.DrawString("Servos:", f, Brushes.Black, ix, iy)
        For n = 0 To 4
          drawbar(g, n, n, iy, f, True)
        Next
        iy += 30
        g.DrawString("Light Sensors:", f, Brushes.Black, ix, iy)
        iy += 40
        For n = 0 To 5
          drawbar(g, sersv(n), n, 230, iy, f)
        Next
        iy += 20
        g.DrawString("Touch Sensor", f, Brushes.Black, ix, iy)
        drawmic(g, 5, f, xbase, iy)
        iy += 20
        g.DrawString("Range Sensor", f, Brushes.Black, ix, iy)
        drawbar(g, 12, f, iy)
        iy = 20
      ElseIf cp.hw = phw.tshirt Then
        Dim sersv As Integer() = {9, 8, 6, 7, 10, 11}

        g.DrawString("Servos:", f, Brushes.Black, ix, iy)
        For n = 0 To 4
          ' Differs from the turboprop layout only in drawing the servo bars without inversion.
          drawbar(g, n, n, iy, f, False)
        Next
        iy += 30
        g.DrawString("Light Sensors:", f, Brushes.Black, ix, iy)
        iy += 40
        For n = 0 To 5
          drawbar(g, sersv(n), n, 230, iy, f)
        Next
        iy += 20
        g.DrawString("Touch Sensor", f, Brushes.Black, ix, iy)
        drawmic(g, 5, f, xbase, iy)
        iy += 20
        g.DrawString("Range Sensor", f, Brushes.Black, ix, iy)
        drawbar(g, 12, f, iy)
        iy = 20
      End If


    Catch
    End Try
  End Sub


  Public Overrides Function getmsturn(ByVal deg As Integer, ByVal sp As Integer) As Integer
    Return 0
  End Function

  ''' <summary>
  '''   Send all the integer values to the client
  ''' </summary>
  ''' <param name="s1">values of the string</param>
  ''' <remarks></remarks>
  Public Overrides Sub sendInts(ByVal s1 As Integer())
    'we will send to the object a 4 byte key
    With cp
      Dim ch As extch = .dat.lookup("vin", False)
      If ch Is Nothing Then Return

      Dim addr As Integer = ch.addr
      Dim i As Integer
      ' Each value goes to the next 4-byte word from the vin address, and only the last carries
      ' the sync flag; three values write addr and addr+4 unsynced, then addr+8 synced.
      For i = 0 To s1.Length - 2
        .com.Send(addr, s1(i), False)
        addr += 4
      Next
      .com.Send(addr, s1(i), True) 'sync the stuff at the end
    End With

  End Sub

  Public Overrides Sub servo(ByVal id As Integer, ByVal ang As Integer)
    ' Command codes sent through setvar here: 1 move-turn, 2 servo, 7 color, 8 sound, 9 motors, 10
    ' turn, 11 cruise.
    Me.setvar(2, id, ang, 0)
  End Sub

  Public Overrides Function turn(ByVal deg As Integer) As Boolean
    Me.setvar(10, deg, motorcruise, 0)
    Return True
  End Function

  Public Overrides Function moveturn(ByVal mm As Integer, ByVal turn As Integer) As Boolean
    Me.setvar(1, mm, turn, motorcruise)
    Return True
  End Function

  Public Overrides Sub updcruise()
    Me.setvar(11, motorcruise, 0, 0)
  End Sub


  Public Overrides Sub setcolor(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
    Me.setvar(7, r, g, b)
  End Sub

  Public Overrides Sub setmotor(ByVal ml As Integer, ByVal mr As Integer)
    Me.setvar(9, ml, mr, 0)
  End Sub

  Public Overrides Function getval(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
    ' Values 0..9 read the same channel and 10..19 read channel pt-7 (10 gives 3, 19 gives 12); 20
    ' and above fall through and return 0.
    Select Case pt
      Case Is < 10
        Return cp.dat.ch(pt).getint
      Case Is < 20
        Return cp.dat.ch(pt - 7).getint
    End Select
  End Function


  ''' <summary>
  ''' Swith to the speaker and play a sound by changing the period
  ''' </summary>
  ''' <param name="freq">frequence of the beep in hertz</param>
  ''' <param name="dur">duration in ms of the beep</param>
  ''' <remarks></remarks>
  Public Overrides Sub sound(ByVal freq As Integer, ByVal dur As Integer)
    Me.setvar(8, freq, dur, 0)
  End Sub

  Public Overrides Function isconnected() As Boolean
    ' Always reports not connected.
    Return False

  End Function

  Public Overrides Sub init()

  End Sub

  Public Overrides Sub connect(ByVal c As String, ByVal cvar As System.Collections.Generic.Dictionary(Of String, String))

    Dim stat As String = "connecting"
    Try

      cp = New PropellerC
      With cp
        .com = extd.getcom(cp)

        .hw = d.hw
        ' The custom node is created once and reused through d.custom on later connects.
        If d.custom Is Nothing Then
          d.custom = New customC.nodeC("propeller")
          d.custom.maxbaud = 2000000
        End If
        .custom = d.custom

        stat = "creating object"
        .dat = New datac(cp)
        Dim t As portd
        t = d.portd
        Dim plist As New List(Of portd)
        ' Builds the candidate ports. The automatic entry tries every listed port; auto mode moves
        ' the chosen port to the front of the full list, removing it first so it is tried only
        ' once; otherwise only the chosen port is tried.
        If t Is extd.autobot Then
          plist.AddRange(extd.portlist.list)
        Else
          If extd.portlist.isautomode Then
            plist.AddRange(extd.portlist.list)
            If plist.Contains(t) Then plist.Remove(t)
            plist.Insert(0, t) 'add design test at top list
          Else
            plist.Add(t)
          End If

        End If
        d.com.Close()
        Dim mcompile As Boolean
        ' The loop variable is cp.portd itself, so on each pass it holds the port being tried.
        For Each .portd In plist
          ' A positive stresult ends the attempt without raising an error.
          If extd.stresult > 0 Then Return
          .com.Close()
          If .com.open(.portd) Then
            .doconfig = True
            Dim spath As String = System.IO.Path.GetDirectoryName(c)
            ' Output image path and library search folders: the source file's folder and a
            ' "library" folder beside it.
            .fn = pcmb(spath, "rafakbrain.bin")
            extd.ldir.Clear()
            extd.ldir.Add(spath & IO.Path.DirectorySeparatorChar)
            extd.ldir.Add(pcmb(System.IO.Directory.GetParent(spath).ToString, "library" & IO.Path.DirectorySeparatorChar))
            stat = "compiling file"
            If .compile(mcompile) Then
              stat = "loading file"
              .loadimg(0)

              stat = "connecting"
              ' OrElse makes a second connect attempt only when the first one fails.
              If .com.connect() OrElse .com.connect() Then
                linkG.processCfg(cp, False)
                Return
              Else
                extd.msg("Connection failed", "connection")
                .com.Close()
              End If

            Else
              ' A compile failure aborts the whole attempt instead of moving on to the next port.
              Throw New pexception("Compilation Error: " & d.lresult.Compile.Error)
            End If
          End If
        Next
      End With

      ' Reached only when no candidate port both opened and connected.
      Throw New pexception("Failed to connect to propeller")
    Catch ex As Exception
      Throw ex
    End Try

  End Sub

  ''' <summary>
  ''' write a 32 bit value on the servo port
  ''' </summary>
  ''' <param name="b">value of the ports to be written</param>
  ''' <remarks></remarks>
  Private Sub setvar(ByVal b As Integer, ByVal c As Integer, ByVal d As Integer, ByVal e As Integer)

    With cp

      ' Writes a four-word command block at the vin channel address: the three parameters at
      ' offsets 4, 8 and 12, then the command code at offset 0 with the sync flag, so the code is
      ' sent last. Does nothing if the program has no vin channel.
      Dim ch As extch = .dat.lookup("vin", False)
      If ch Is Nothing Then Return

      Dim addr As Integer = ch.addr
      .com.Send(addr + 4, c, False)
      .com.Send(addr + 8, d, False)
      .com.Send(addr + 12, e, False)
      .com.Send(addr, b, True)
    End With

  End Sub

  Public Overrides Sub close()

    ' Does nothing until connect has created cp.
    If cp Is Nothing Then Return
    With cp
      .com.Close()
    End With

  End Sub

End Class
