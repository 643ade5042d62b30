' Implements the ExtData hooks for one current device, held in d, and everything that runs through
' it. switchdevice builds the compiler object, its datac and, via getcom, its link. finishcfg then
' picks the start view and initialises that data and link, so it must follow switchdevice. The
' send overloads and updateFrame turn channel values and trigger settings into 32-bit writes at
' device addresses through d.com. The rest parses and formats numbers with prefix letters, shows
' error dialogs, starts external tools and sets up folders and settings at startup.
Imports vpwidget
Public Class MExtData
    Inherits ExtData
    Sub New()
        tv = New extArray(d)
    End Sub

    Private Declare Auto Function GetShortPathName Lib "kernel32" Alias "GetShortPathName" (ByVal lpszLongPath As String, ByVal lpszShortPath As System.Text.StringBuilder, ByVal cchBuffer As Integer) As Integer
    Public Overrides Function GetShortPath(ByVal longPath As String) As String
        ' First call with no buffer returns the buffer size needed, terminator included; the
        ' second call fills a buffer of exactly that size.
        Dim requiredLength As Integer = GetShortPathName(longPath, Nothing, 0)
        Dim shortPath As New System.Text.StringBuilder(requiredLength)
        GetShortPathName(longPath, shortPath, shortPath.Capacity)
        Return shortPath.ToString()
    End Function

    Declare Auto Function SetDllDirectory Lib "kernel32.dll" (ByVal lpFileName As String) As Boolean
    Public Overrides Function getcom(ByVal d As compilerC) As ComlinkC
        ' Picks the link class from the compiler id; the bs2 link differs by extd.mode. Every id
        ' not listed gets Conduit2C.
        With d
            Select Case .id
                Case compilerC.comEN.bs2
                    If extd.mode = 0 Then
                        .com = New bs2C
                    Else
                        .com = New bs2for12BC
                    End If
                Case compilerC.comEN.pic
                    .com = New PicC
                Case compilerC.comEN.nxt
                    .com = New nxtcomc
                Case compilerC.comEN.asebasc
                    .com = New conAsebaC
                Case compilerC.comEN.arduino
                    .com = New ardC
                Case Else
                    .com = New Conduit2C
            End Select
            ' Gives the link a pointer back to its device. switchdevice ignores the return value
            ' and relies on d.com being set here.
            .com.myd = d
            Return .com
        End With
    End Function

    Public Overrides Sub finishcfg(ByVal md As vpwidget.compilerC)
        ' Mode 0 makes sure a "begin#" view entry exists, then lets the last used view win when
        ' keepstartview is set. Mode 1 uses the stored entry as is; other modes leave startview
        ' alone.
        If extd.mode = 0 Then
            If Not d.cfg.hasEntry(k("v", "begin#")) Then
                d.cfg(k("v", "begin#")) = Settings1.defaultValue.firstview
            End If
            Dim fv As String = d.cfg(k("v", "begin#"))
            If Settings1.defaultValue.keepstartview _
                AndAlso extd.lastview > "" Then
                fv = extd.lastview
            End If
            extd.startview = findtab(fv)
        ElseIf extd.mode = 1 Then
            extd.startview = findtab(d.cfg(k("v", "begin#")))
        End If
        ' Needs md.dat and md.com to exist already, as switchdevice leaves them.
        md.dat.initData()
        md.com.initdata()
    End Sub

    Public Overrides Sub enddevices()
        If mapthread IsNot Nothing Then
            mapthread.Abort()
        End If
    End Sub

    Public Overrides Sub switchdevice(ByVal f As String, Optional ByRef nick As String = Nothing)
        Dim noname As Boolean = False
        Dim pd As compilerC
        If d IsNot Nothing Then
            ' Choosing the same device and nick again does nothing. With VB string comparison, a
            ' Nothing nick equals "".
            If d.name = f And d.nick = nick Then
                Return
            End If
            ' The old link is closed before the new device replaces d. noname records that there
            ' was a previous device whose port settings are carried over below.
            noname = True
            d.com.Close()
        End If
        Select Case f
            Case bsC.text
                pd = New bsC()
            Case asebaC.text
                pd = New asebaC()
            Case arduinoC.text
                pd = New arduinoC()
            Case rpiC.text
                pd = New rpiC()
            Case robotcC.text : pd = New robotcC()
            Case propBasic.text : pd = New propBasic()
            Case picaxeC.text : pd = New picaxeC()
            Case nxtC.text : pd = New nxtC()
            ' Unknown device names fall back to PropellerC, and f is rewritten so pd.name and the
            ' devices key match what was built.
            Case Else : pd = New PropellerC() : f = PropellerC.text
        End Select
        pd.name = f
        ' Each device but the Propeller (whose links make their own) gets its board node here.
        If Not TypeOf pd Is PropellerC Then pd.custom = New customC.nodeC(f)
        If noname Then pd.portd = d.portd
        d = pd
        d.nick = nick
        ' The map thread starts at most once: it is only created while mapthread is Nothing, and
        ' never for the nick "COM1".
        If nick <> "COM1" And mapthread Is Nothing Then
            mapthread = New System.Threading.Thread( _
                New System.Threading.ThreadStart(AddressOf vpwidget.compilerC.mapc.domaps))
            mapthread.Start()
        End If
        ' The data object must be built before getcom, and both before the device is registered
        ' under its nick.
        d.dat = New datac(d)
        getcom(d)
        devices(d.nick) = d
    End Sub
    ''' <summary>The kind of device switchdevice makes for files of type ext, or Nothing.</summary>
    Public Overrides Function devicekind(ByVal ext As String) As String
        ' kinds and made are parallel arrays in the same order as switchdevice's Select. A
        ' throwaway instance of each compiler is built just to read its ext. The first
        ' case-insensitive match wins, so a shared extension resolves to the earlier entry.
        Dim kinds() As String = {bsC.text, asebaC.text, arduinoC.text, rpiC.text, robotcC.text, propBasic.text, picaxeC.text, nxtC.text, PropellerC.text}
        Dim made() As compilerC = {New bsC, New asebaC, New arduinoC, New rpiC, New robotcC, New propBasic, New picaxeC, New nxtC, New PropellerC}
        For i As Integer = 0 To kinds.Length - 1
            If String.Equals(made(i).ext, ext, StringComparison.OrdinalIgnoreCase) Then Return kinds(i)
        Next
        Return Nothing
    End Function
    Public Overrides Function ReadHub(ByVal addr As Integer, ByRef res As Integer) As Boolean
        Return d.com.Read(addr, res)
    End Function

    Public Overrides Sub showreg(ByVal s As String)
        Using r As New Reg(s)
            r.ShowDialog(md)
        End Using
    End Sub

    Public Overrides Function allow(ByVal b As Integer) As Boolean
        ' Tests bit b of permi; any nonzero result becomes True. For example, b = 3 tests the mask
        ' 8.
        Return permi And (1 << b)
    End Function

    Public Overrides Sub sendDefaults()
        ' setVal chooses what happens to each channel. 1 sends the default once and then clears
        ' itself. 2 resends the edited value on every call. 0 only refreshes editValue from the
        ' channel's current reading.
        For Each ch1 As extch In d.dat.ch
            Dim ch As extch = ch1
            Select Case ch.setVal
                Case 1
                    ' send returns the sent value as a UInteger. GetBytes/ToInt32 reinterprets it
                    ' back to signed before div, so -1 comes back as -1 rather than 4294967295.
                    ch.editValue = ch.div(BitConverter.ToInt32(BitConverter.GetBytes(send(ch1.addr, ch.mul(ch.defaultValue))), 0))
                    ch.setVal = 0
                Case 2
                    ch.editValue = ch.div(BitConverter.ToInt32(BitConverter.GetBytes(send(ch1.addr, ch.mul(ch.editValue))), 0))
                Case 0
                    ch.editValue = ch.div(ch1.getdbl)
            End Select
        Next
    End Sub

    Private Function limit(ByVal b As extch, ByVal val As Double) As Double
        ' A NaN bound means there is no limit on that side. The maximum is checked first, so a
        ' value above maxv never reaches the minv test.
        If Not Double.IsNaN(b.maxv) AndAlso val > b.maxv Then
            Return b.maxv
        Else
            If Not Double.IsNaN(b.minv) AndAlso val < b.minv Then
                Return b.minv
            End If
        End If
        Return val
    End Function

    Public Overrides Sub sendStrToCh(ByVal c As extch, ByVal str As String)
        Dim sendv As Integer
        ' arrayC = -1 means a plain channel at its own address; otherwise the value goes to the
        ' address of the array it belongs to.
        If c.arrayC = -1 Then
            sendv = c.addr
        Else
            sendv = d.dat.array(c.arrayC).propPtr
        End If
        ' The raw string is recorded in changed before any branch, so buttons and calc channels
        ' are recorded even though nothing is sent for them.
        changed(c.name) = str
        ' base -1 sends text as a zero-terminated string. base -2 sends the scaled, limited value
        ' as the 4 raw bytes of a Single. Any other base sends the scaled, limited value through
        ' the Double overload.
        If c.base = -1 Then
            send(sendv, str)
        ElseIf c.base = -2 Then
            Dim newv As Single = c.mul(limit(c, str2val(str)))
            Dim b() As Byte = BitConverter.GetBytes(newv)
            ' len 4 with no terminator sends exactly one word, the float's bit pattern.
            send(sendv, b, 4, False).ToString()
        Else
            Dim dd# = limit(c, str2val(str))
            Select Case c.type
                Case datac.DataType.button, datac.DataType.calc
                    Return
                Case datac.DataType.editCh
                    c.editValue = dd
            End Select
            send(sendv, c.mul(dd))
        End If
    End Sub

    Public Overrides Function send(ByVal cfg As Integer, ByVal val As Double, Optional ByVal flush As Boolean = True) As UInteger
        Try
            ' CInt rounds half to even, so 2.5 goes out as 2 and 3.5 as 4. Any failure returns 0
            ' instead of throwing.
            d.com.Send(cfg, CInt(val), flush)
            ' Masking the Integer with a Long gives its unsigned bit pattern: -1 returns
            ' 4294967295.
            Return CUInt(CInt(val) And &HFFFFFFFFL)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Overrides Sub sendcmd(ByVal val As Byte, Optional ByVal flush As Boolean = True)
        d.com.Sendcmd(val, flush)
    End Sub

    Public Overrides Sub sendterm(ByVal val As Byte, Optional ByVal flush As Boolean = True)
        d.com.Sendterm(val, flush)
    End Sub

    Public Overrides Function send(ByVal cfg As Integer, ByVal val As Integer, Optional ByVal flush As Boolean = True) As UInteger
        Try
            d.com.Send(cfg, val, flush)
            Return CUInt(val And &HFFFFFFFFL)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Overrides Function send(ByVal cfg As Integer, ByVal val As String, Optional ByVal flush As Boolean = True) As String
        Try
            Dim byt() As Byte
            Dim forcode As New System.Text.ASCIIEncoding()
            byt = forcode.GetBytes(val)
            ' len is the index of the last byte and the string is always terminated. "ABCDE" sends
            ' "ABCD" at cfg and then 'E',0,0,0 at cfg+4. "ABCD" sends itself and then a zero word
            ' at cfg+4.
            send(cfg, byt, byt.Length - 1, True)
            Return val
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Sends b as little 32-bit words at cfg, cfg+4 and so on. The loop sends every full word that
    ''' ends at or before index len. With terminate, the last 0 to 3 bytes are copied into the
    ''' zeroed lb and sent as one final word, whose unused bytes give the terminating zero.
    ''' </summary>
    Public Overrides Function send(ByVal cfg As Integer, ByVal b() As Byte, ByVal len As Integer, ByVal terminate As Boolean, Optional ByVal flush As Boolean = True) As UInteger
        Try
            Dim lb(4) As Byte, k As Integer, lk As Integer, ti As Integer
            For k = 0 To len - 3 Step 4
                ti = BitConverter.ToInt32(b, k)
                d.com.Send(cfg + k, ti, flush)
            Next
            lk = k
            If terminate Then
                For k = lk To len
                    lb(k - lk) = b(k)
                Next
                ti = BitConverter.ToInt32(lb, 0)
                d.com.Send(cfg + lk, ti, flush)
            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Overrides Function fromfloat(ByVal i As Integer) As Double
        ' Reinterprets the integer's bits as an IEEE single, so &H3F800000 gives 1.0.
        Dim b As Byte() = BitConverter.GetBytes(i)
        Dim f As Single = BitConverter.ToSingle(b, 0)
        Return f
    End Function

    Public Overrides Function makeFileShort(ByVal bd As String, ByVal f As String) As String
        ' Strips the base folder case-insensitively, so the result keeps the character that
        ' followed bd. makeFileLong looks for cS as the first character to know it must re-add bd.
        If f.StartsWith(bd, StringComparison.CurrentCultureIgnoreCase) Then
            Return f.Substring(bd.Length)
        Else
            Return f
        End If
    End Function

    Public Overrides Function makeFileLong(ByVal bd As String, ByVal inp As String) As String
        ' A Nothing input becomes cS and so takes the path-joining branch below.
        If inp = Nothing Then inp = cS
        If inp(0) <> cS Then
            Return inp
        End If
        ' Drops the leading marker so Path.Combine treats the rest as relative to bd.
        inp = inp.Substring(1)
        Return System.IO.Path.Combine(bd, inp)
    End Function

    Public Overrides Function str2val(ByVal s As String) As Double
        Dim ss As String = s.ToLower
        Try
            ' true/false are matched case-insensitively and give 1/0. "$" means hex and "%" means
            ' binary, both read as UInt32, so "$FF" gives 255 and "%101" gives 5. Anything else
            ' goes through unsci.
            If ss = "true" Then
                str2val = 1
            ElseIf ss = "false" Then
                str2val = 0
            ElseIf s(0) = "$" Then
                str2val = Convert.ToUInt32(s.Substring(1), 16)
            ElseIf s(0) = "%" Then
                str2val = Convert.ToUInt32(s.Substring(1), 2)
            Else
                str2val = unsci(s)
            End If
        Catch ex As Exception
            ' Parse errors, including an empty string failing at s(0), are traced and the function
            ' returns 0.
            extd.errTrace(ex)
        End Try
    End Function

    Public Overrides Sub addUndo()
        ' Keeps a single undo level: each call replaces the previous snapshot with the widgets'
        ' current XML.
        undoX = New xmldocument2
        undoX.AppendChild(widgets.toXML(undoX))
        Return
    End Sub

    Public Overrides Sub updateFrame()
        If Not d.connected Then Return
        ' Does nothing without a connection or a frame buffer. When mpscope is present it updates
        ' the frame entirely on its own.
        If qslen = 0 Then Return
        If mpscope IsNot Nothing Then
            mpscope.doupdateframe()
            Return
        End If
        If framegraph Is Nothing Then
            ' With no frame graph, only the trigger word at qsptr is cleared before command 3.
            d.com.Send(extd.qsptr, 0, False)
            d.com.Sendcmd(3, True)
            Return
        End If
        With framegraph
            ' Trigger layout from qsptr: +0 mask, +4 and +8 the two levels, +16 enable flag, +20
            ' frame count. Every write uses flush False, and only the final Sendcmd(3, True)
            ' flushes.
            If .tr.isactive Then
                d.com.Send(extd.qsptr + 4, .tr.v1, False)
                d.com.Send(extd.qsptr + 8, .tr.v2, False)
                d.com.Send(extd.qsptr, .tr.mask, False)
                d.com.Send(extd.qsptr + 16, 1, False)
            Else
                d.com.Send(extd.qsptr, 0, False)
                d.com.Send(extd.qsptr + 16, 0, False)
            End If
            frametriggered = .tr.isactive
            Dim scpx As Boolean = False
            ' Recomputes extd.framects from the screen time before it is written to +20; a zero
            ' timeScreen is changed in the graph too.
            updateFrameHz(.timeScreen)
            d.com.Send(extd.qsptr + 20, extd.framects, False)
            d.com.Sendcmd(3, True)
        End With
    End Sub

    Private Sub postBget()
        ' Short pause run after the link attempt in connectProp.
        System.Threading.Thread.Sleep(10)
    End Sub

    Public Overrides Sub doeeprom(ByVal s As String)
        mpscope.psadc.doeeprom(s)
    End Sub

    Public Sub updateFrameHz(ByRef timeScreen As Double)
        ' A zero time is replaced by 0.1, and because timeScreen is ByRef the caller sees that
        ' change.
        If timeScreen = 0 Then timeScreen = 0.1
        ' Aims for 180 samples per screen time: 0.1 gives noSamples = 1800, and framects = propclk
        ' / 1800.
        Dim noSamples As Long = CLng(180 / timeScreen)
        extd.framects = CInt(extd.propclk / noSamples)
        ' Each buffer size allows only some small counts. 1464 maps counts below 4 to 0 and below
        ' 17 to 1. 5784 rounds counts up to 4 into 0, 2 or 4. noSamples is then recomputed from
        ' the chosen divisor. Any other size throws.
        Select Case extd.qslen
            Case 1464
                If extd.framects < 4 Then
                    extd.framects = 0
                    noSamples = extd.propclk \ 4
                ElseIf extd.framects < 17 Then
                    extd.framects = 1
                    noSamples = extd.propclk \ 16
                End If
            Case 5784
                Select Case extd.framects
                    Case Is <= 1
                        extd.framects = 0
                        noSamples = extd.propclk
                    Case Is <= 2
                        extd.framects = 2
                        noSamples = extd.propclk \ 2
                    Case Is <= 4
                        extd.framects = 4
                        noSamples = extd.propclk \ 4
                End Select
            Case Else
                Throw New Exception("bug")
        End Select
        ' Modes other than 0 apply the new frame time at once; mode 0 only keeps it in
        ' timeFrameTmp.
        extd.timeFrameTmp = CDbl(d.cfg.framesamples) / noSamples
        If extd.mode <> 0 Then
            extd.timeFrame = extd.timeFrameTmp
        End If
    End Sub

    Public Overrides Sub reset()
        ' Does nothing until addUndo has taken a snapshot. The widget list is dropped before the
        ' background reloads from the saved XML and reapplies the configuration.
        If undoX Is Nothing Then Return
        Dim old As Integer = gtabs.TabIndex
        widgets = Nothing
        DirectCast(gr, WidgetBgnd).loadwidget(extd.undoX)
        WidgetBgnd.fromcfg()
    End Sub

    Public Overrides Sub msg(ByVal str As String, Optional ByVal r As String = "Error")
        msgl(str, "", r)
    End Sub

    Public Delegate Sub Invoker(ByVal str As String, ByVal link As String, ByVal r As String)
    Public Overrides Sub msgl(ByVal str As String, ByVal link As String, Optional ByVal r As String = "Error")
        ' Calls from other threads are posted to the main form and return at once, without waiting
        ' for the message to close.
        If mf.InvokeRequired Then
            Dim i As New Invoker(AddressOf msgl)
            mf.BeginInvoke(i, New Object() {str, link, r})
            Return
        End If
        ' inmsg stays True while the modal message box is open, and the text is traced once it
        ' closes.
        inmsg = True
        LMsg.Show(mf, str, link, r)
        inmsg = False
        Tracer(str, 0)
    End Sub

    Public Overrides Sub viewtext(ByVal s As String, ByVal t As String)
        Using vt As New viewText()
            vt.Text = t
            vt.TextBox1.Text = s
            ' Puts the caret at the end of the text.
            vt.TextBox1.SelectionStart = s.Length
            vt.ShowDialog(mf)
        End Using
    End Sub

    Public Overrides Function errmsg(ByVal ex As Exception, ByVal exp As String, Optional ByVal l As String = "") As Boolean
        ' Errors are only shown while running; otherwise the caller gets False at once.
        If Not extd.running Then Return False
        Dim retab As Integer
        Dim cont As Boolean = True
        Dim body As New RichTextBox
        Dim lb As New Label
        Dim lnk As New LinkLabel
        Dim title As String, traceback As String
        Dim tx4 As Integer, tx5 As Integer, e_tx4 As String, tx4d As Integer
        Dim tx4px As Integer
        Dim tx3last As Integer, tx3len As Integer
        ' The device link is dropped first; a failure to disconnect is ignored so the report still
        ' appears.
        Try
            disconnectProp()
        Catch ex1 As Exception
        End Try
        If ex Is Nothing Then
            ex = New Exception("")
        ElseIf TypeOf ex Is vpex Then
            l = DirectCast(ex, vpex).link
        End If
        ' When errTrace reports the exception as handled, no dialog is shown and True is returned.
        If extd.errTrace(ex) Then
            inerr = False
            Return True
        End If
        ' inerr blocks a second dialog while one is already being built or shown.
        If inerr Then Return False
        inerr = True
        inmsg = True
        ' A help link, either passed in or taken from a vpex, is built into the web address after
        ' the conf prefix; otherwise the link controls are hidden.
        If l > "" Then
            l = String.Format(extd.weburl, conf & l)
            lnk.Text = l
            lb.Visible = True
            lnk.Visible = True
        Else
            lb.Visible = False
            lnk.Visible = False
        End If
        body.Text = exp & vbCrLf
        traceback = getTrace()
        ' retab marks the length of the caller's heading, which is later set in bold.
        retab = exp.Length
        Dim abort As Boolean
        Try
            Dim ax As xmlEx
            Dim iax = TypeOf ex Is xmlEx
            ' Syntax errors append an XML excerpt. tx4d records where it starts so it can be
            ' indented later, and when a position is known a 10-character span at that offset is
            ' coloured red.
            If iax Then
                ax = DirectCast(ex, xmlEx)
                title = "Syntax"
                tx4d = body.TextLength
                body.Text += getxmlfromline(ax.line, tx4d, tx4)
                If ax.pos > 0 Then
                    tx5 = ax.pos + tx4d : tx4px = 10
                End If
                ax = Nothing
            ElseIf TypeOf ex Is vpcfgex Then
                ' Configuration errors and plain vpex replace the whole body with the message and
                ' set cont False, which routes them to the simpler UserErrMsg dialog.
                cont = False
                Dim cx As vpcfgex = DirectCast(ex, vpcfgex)
                title = "file configuration"
                body.Text = ex.Message
                With body
                    .Text &= vbCrLf & vbCrLf & "The program has stopped testing the configuration for ""shape"". For this reason, some of the slider and edit boxes might not be properly set." & vbCrLf
                End With
                cx = Nothing
            ElseIf TypeOf ex Is wdgtex Then
                Dim wx As wdgtex = DirectCast(ex, wdgtex)
                title = "widget"
                If wx.wdgt IsNot Nothing Then
                    body.Text &=
                        String.Format("Name: {0} Type: {1}{2}",
                                      wx.wdgt.name, wx.wdgt.type, vbCrLf)
                    tx4d = body.TextLength
                    body.Text &= wx.wdgt.getxml(tx4d, tx4) & vbCrLf
                End If
                ' For widget errors that have a configuration entry, tx3last and tx3len mark that
                ' text so it is set small and indented below.
                If wx.wdgt IsNot Nothing AndAlso d.cfg.hasEntry(wx.wdgt.name) Then
                    body.Text &= vbCrLf & "Widget configuration:" & vbCrLf
                    e_tx4 =
                        wx.wdgt.name & " content: " & d.cfg.cfgstring(wx.wdgt.name) & vbCrLf
                    tx3last = body.TextLength
                    tx3len = e_tx4.Length
                    body.Text &= e_tx4 & vbCrLf
                End If
                wx = Nothing
            ElseIf TypeOf ex Is vpex Then
                cont = False
                Dim bx As vpex = DirectCast(ex, vpex)
                title = "vp"
                body.Text = ex.Message
                bx = Nothing
            Else
                title = "vp"
                With body
                    .Text &= ex.Message & vbCrLf
                End With
            End If
            If ex.InnerException IsNot Nothing Then
                With body
                    .Text &= vbCrLf & "Message trace:"
                    ' Walks the chain of inner exceptions, appending each message. This leaves ex
                    ' at the innermost one, so the stack trace logged next is the innermost one's.
                    While ex.InnerException IsNot Nothing
                        ex = ex.InnerException
                        .Text &= vbCrLf & " - " & ex.Message
                    End While
                End With
            End If
            Console.Out.WriteLine(body.Text)
            traceback &= vbCrLf & "stack trace :-" & ex.StackTrace
            Console.Out.WriteLine(ex.StackTrace)
            If ex.InnerException IsNot Nothing Then
                traceback &= vbCrLf & "inner stack trace :-" & ex.InnerException.StackTrace
            End If
            extd.dbg(traceback)
            body.Select(0, retab)
            body.SelectionFont = New Font("Arial", 12.0, FontStyle.Bold)
            If tx3len > 0 Then
                body.Select(tx3last, tx3len)
                body.SelectionFont = New Font("Arial", 8.0)
                body.SelectionIndent = 30
                ' After indenting a block, the character just past it has its indent reset so the
                ' following text is not indented.
                body.Select(tx3last + tx3len + 1, 1)
                body.SelectionIndent = 0
            End If
            If tx4 > 0 Then
                body.Select(tx4d, tx4)
                body.SelectionFont = New Font("Arial", 8.0)
                body.SelectionIndent = 30
                body.Select(tx4d + tx4 + 1, 1)
                body.SelectionIndent = 0
            End If
            If tx5 > 0 Then
                body.Select(tx5, tx4px)
                body.SelectionColor = Color.Red
            End If
            body.DeselectAll()
            ' Both dialogs can close the main form through an Abort result.
            If cont Then
                Using emf As New ErrMsg
                    emf.upd(lb, lnk, body, traceback)
                    emf.ShowDialog(mf)
                    abort = emf.DialogResult = Windows.Forms.DialogResult.Abort
                End Using
            Else
                Using emf As New UserErrMsg
                    emf.Text = title
                    emf.t.Text = body.Text
                    emf.link.Text = l
                    emf.link.Visible = l > ""
                    emf.Label.Visible = l > ""
                    emf.ShowDialog(mf)
                    abort = emf.DialogResult = Windows.Forms.DialogResult.Abort
                End Using
            End If
            If abort Then mf.Close()
        Catch ex1 As Exception
            ' If building or showing the report fails, a plain message is shown instead.
            msg("message failed:" & ex.Message & vbCrLf & ex1.Message, msgErr)
        End Try
        ' Both flags are cleared and False is returned whether or not the dialog could be shown.
        inerr = False : inmsg = False
        Return False
    End Function

    Public Overrides Function callDos(ByVal setd As Dictionary(Of String, String), ByVal app As String, ByVal workingdir As String, ByVal arg As String, ByVal err As DataReceivedEventHandler) As Process
        Dim proc As New Process
        ' Each value has %VAR% references expanded and is set on this process before StartInfo is
        ' read, so the started program inherits these variables.
        For Each key As String In setd.Keys
            Dim s As String = Environment.ExpandEnvironmentVariables(setd(key))
            Environment.SetEnvironmentVariable(key, s)
        Next
        With proc.StartInfo
            .FileName = app
            Dim s As String = .EnvironmentVariables("path")
            ' Shell execution is turned off, which redirected streams require.
            .UseShellExecute = False
            .WorkingDirectory = workingdir
            .CreateNoWindow = True
            .RedirectStandardError = True
            AddHandler proc.ErrorDataReceived, err
            ' Standard output is redirected but not read here. Only standard error is read, line
            ' by line through the err handler, once BeginErrorReadLine starts it after a
            ' successful start.
            .RedirectStandardOutput = True
            .Arguments = arg
            Try
                proc.Start()
            Catch ex As Exception
                extd.msg("Failure to start " & .FileName & " - " & ex.Message, msgErr)
                ' A program that fails to start is reported and gives Nothing, so callers must
                ' check for it.
                Return Nothing
            End Try
        End With
        proc.BeginErrorReadLine()
        Return proc
    End Function

    Public Overrides Sub firstview2()
        ' Skips the first view while the devices tab is selected.
        If CStr(gtabs.SelectedTab.Tag) = tagDevs Then
            Return
        End If
        firstView()
    End Sub

    Public Overrides Function connectProp(Optional ByVal wait As Boolean = False) As Boolean
        d.how = compilerC.doS.connectlv
        ' Runs the link attempt under a progress dialog, then postBget. The result comes from
        ' d.connected rather than from domatch.
        vpwidget.ProgressD.run(md, "Linking ...", 5000,
            AddressOf domatch, "", AddressOf postBget)
        Return d.connected
    End Function

    Private Function domatch() As Boolean
        ' Clears the previous result and file name before each link attempt.
        d.rslt = ""
        d.fn = ""
        Return linkG.link()
    End Function

    Public Overrides Function pause() As Boolean
        Return linkG.pause()
    End Function

    Public Overrides Function disconnectProp() As Boolean
        Return linkG.disconnect()
    End Function

    Public Overrides Function fbyte(ByVal n As Integer) As Integer
        ' n is a byte index into the fzdata words: n >> 2 picks the word and n And 3 the byte,
        ' lowest first. n = 6 reads bits 16-23 of fzdata(1).
        Dim i As Integer = n >> 2
        Select Case n And 3
            Case 0 : Return fzdata(i) And 255
            Case 1 : Return (fzdata(i) >> 8) And 255
            Case 2 : Return (fzdata(i) >> 16) And 255
            Case 3 : Return (fzdata(i) >> 24) And 255
        End Select
    End Function

    Public Overrides Sub setfbyte(ByVal n As Integer, ByVal v As Integer)
        Dim b(4) As Byte
        Dim i As Integer = Math.Floor(n / 4)
        ' Reads, patches and writes back the whole word. On a little-endian machine byte n And 3
        ' is the same lane that fbyte reads.
        b = BitConverter.GetBytes(fzdata(i))
        b(n And 3) = CByte(v)
        fzdata(i) = BitConverter.ToInt32(b, 0)
    End Sub

    Public Sub copydir(ByVal src As String, ByVal dst As String)
        ' A trailing separator lets names be appended directly. dst is created even when src does
        ' not exist.
        If Not dst.EndsWith(IO.Path.DirectorySeparatorChar) Then dst &= IO.Path.DirectorySeparatorChar
        If Not IO.Directory.Exists(dst) Then
            IO.Directory.CreateDirectory(dst)
        End If
        If Not IO.Directory.Exists(src) Then Return
        Dim el As String
        ' Copies recursively, overwriting existing files.
        For Each el In IO.Directory.GetFileSystemEntries(src)
            If IO.Directory.Exists(el) Then
                copydir(el, dst & IO.Path.GetFileName(el))
            Else
                System.IO.File.Copy(el, dst & IO.Path.GetFileName(el), True)
            End If
        Next
    End Sub

    Public Overrides Function initfirm(ByVal sdir As String, ByVal ext2 As String) As Boolean
        Dim i As Integer, ref As Boolean
        ' Makes one brush per colour except the last entry of mcolors.
        ReDim mbrush(mcolors.Length - 2)
        For i = 0 To mcolors.Length - 2
            mbrush(i) = New SolidBrush(mcolors(i))
        Next
        appdir = sdir
        userdir = pcmb(My.Computer.FileSystem.SpecialDirectories.MyDocuments, ext2)
        docsdir = pcmb(appdir, DoCS)
        Const st As String = "2020-01-01 -- end"
        If DateTime.Now < New DateTime(2014, 8, 2) Then
            Throw New Exception(st)
        End If
        libdir = pcmb(appdir, NewLib)
        visdir = pcmb(appdir, VisDir)
        ' plugindir ends with a separator: file names are appended to it directly.
        plugindir = pcmb(appdir, pluginS) & IO.Path.DirectorySeparatorChar
        cfgdir = pcmb(appdir, cfgS)
        Dim su As Boolean
        Try
            su = Settings1.defaultValue.iupgraded
        Catch ex As System.Configuration.ConfigurationException
            Dim flnm As String = Nothing
            If ex.InnerException IsNot Nothing Then
                If TypeOf ex.InnerException Is System.Configuration.ConfigurationException Then
                    flnm = DirectCast(ex.InnerException, System.Configuration.ConfigurationException).Filename
                    If flnm = "" Then
                        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(ex.InnerException.Message, "data at the root level is invalid\. Line \d+, position \d+\.\s*\'(?<path1>.+?)\'")
                        If m.Success Then
                            flnm = m.Groups(1).Value
                        End If
                    End If
                End If
            End If
            If flnm > "" Then
                System.IO.File.Delete(flnm)
                Application.Restart()
                System.Diagnostics.Process.GetCurrentProcess.Kill()
            End If
        End Try
        ' On the first run, settings from the earlier install are upgraded and the freshinstall
        ' flag is set.
        If Not su Then
            Settings1.defaultValue.Upgrade()
            Settings1.defaultValue.iupgraded = True
            Settings1.defaultValue.Save()
            extd.freshinstall = True
        End If
        If mono Then
            userdir = appdir
            docsdir = appdir
        Else
            setdll()
            If extd.mode = 0 Then
                ' Mode 0 copies the bundled documents into the user folder on a fresh install or
                ' when the cache folder is missing.
                If extd.freshinstall Or Not IO.Directory.Exists(pcmb(userdir, cache)) Then
                    copydir(pcmb(appdir, DoCS), userdir)
                End If
            End If
            If extd.mode = 2 Then
                Dim tdir As String = pcmb(userdir, doprop)
                If IO.Directory.Exists(tdir) Then
                    Dim f As String = pcmb2(tdir, doprop, "build.ver")
                    If IO.File.Exists(f) Then
                        Dim t() As String = IO.File.ReadAllLines(f)
                        ' When the first line of build.ver matches the expected value, both mode 2
                        ' copies are skipped.
                        If t(0) = "1.10" Then GoTo skipcopy
                    End If
                End If
                copydir(pcmb2(appdir, doprop, "user"), tdir)
                copydir(pcmb2(appdir, doprop, ffroms), pcmb(userdir, ffroms))
            End If
        End If
skipcopy:
        extd.dbg("my docs location: " & userdir)
        ' The working folder is the saved one, or the user folder when none is saved.
        dir = If(Settings1.defaultValue.dir = "", userdir, Settings1.defaultValue.dir)
        If extd.mode <> 1 Then parallaxDir = findprop()
        Return ref
    End Function
    Public Function findprop() As String
        ' Default result when no search finds anything: the doprop folder under appdir, with a
        ' trailing separator.
        Dim fn As String = pcmb(extd.appdir, doprop) & IO.Path.DirectorySeparatorChar
        ' Searches the root of the current drive first, then c: and d:. The first hit wins.
        If findprop2(IO.Path.DirectorySeparatorChar, fn) Then Return fn
        If findprop2("c:", fn) Then Return fn
        If findprop2("d:", fn) Then Return fn
        Return fn
    End Function

    ''' <summary>
    ''' Returns True and sets fn, with a trailing separator, on a match. Otherwise fn is left
    ''' unchanged and the result is False. Search errors are logged and count as no match.
    ''' </summary>
    Public Function findprop2(ByVal r As String, ByRef fn As String) As Boolean
        Try
            Dim dv As New IO.DirectoryInfo(r), d1, d2, d3 As IO.DirectoryInfo
            For Each d1 In dv.GetDirectories
                If d1.Name.StartsWith("Program ") Then
                    For Each d2 In d1.GetDirectories
                        If d2.Name.StartsWith(doprop) Then
                            For Each d3 In d2.GetDirectories
                                If d3.Name.StartsWith("Propeller") Then
                                    fn = d3.FullName & IO.Path.DirectorySeparatorChar
                                    Return True
                                End If
                            Next
                        End If
                    Next
                End If
                If d1.Name.StartsWith("Common ") Then
                    For Each d2 In d1.GetDirectories
                        If d2.Name.StartsWith("Parallax") Then
                            Dim ds() As IO.DirectoryInfo = d2.GetDirectories
                            ' Sorted by name in descending order, so the highest-named version
                            ' folder is tried first.
                            Array.Sort(ds, Function(x As IO.DirectoryInfo, y As IO.DirectoryInfo) String.Compare(y.Name, x.Name))
                            For Each d3 In ds
                                If d3.Name.StartsWith("Propeller") Then
                                    ' Prefers a doprop subfolder (case-insensitive), and falls
                                    ' back to the matched folder itself.
                                    For Each d4 In d3.GetDirectories
                                        If d4.Name.StartsWith(doprop, StringComparison.CurrentCultureIgnoreCase) Then
                                            fn = d4.FullName & IO.Path.DirectorySeparatorChar
                                            Return True
                                        End If
                                    Next
                                    fn = d3.FullName & IO.Path.DirectorySeparatorChar
                                    Return True
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            extd.dbg("find prop failure: " & ex.Message)
        End Try
        Return Nothing
    End Function

    Public Sub setdll()
        Try
            ' Adds plugindir to the folders searched for native DLLs.
            SetDllDirectory(extd.plugindir)

        Catch ex As Exception
            msg("plugin load failure.", msgErr)
            Tracer("plugin dir failure:attempting directory copy as fall back", 1)
            Try
                ' Fallback: copies every .dll from plugindir into appdir, overwriting, and ignores
                ' any error.
                Dim pdir As New IO.DirectoryInfo(extd.plugindir & IO.Path.DirectorySeparatorChar)
                Dim pdl() As IO.FileInfo = pdir.GetFiles("*.dll")
                Dim pe As IO.FileInfo
                For Each pe In pdl
                    Dim fe As String = pe.FullName
                    Dim dfe As String = appdir & fe.Substring(fe.LastIndexOf(IO.Path.DirectorySeparatorChar))
                    IO.File.Copy(fe, dfe, True)
                Next
            Catch ex1 As Exception
            End Try
        End Try
    End Sub

    Public Overrides Function getcfgtext(Optional ByVal fmt As String = "{0}:{1}{2}") As String
        ' Widgets are only passed when the graph background exists.
        Return d.cfg.getcfgtext(d, gtabs.SelectedTab.Text, If(gr Is Nothing, Nothing, widgets), fmt)
    End Function

    Public Overrides Sub addrecent(ByVal fn As String)
        Dim l As New List(Of String)
        l.AddRange(vpwidget.globals.split(Settings1.defaultValue.recent, ct))
        ' Keeps a most-recent-first list of at most 10: an existing entry moves to the front, and
        ' an 11th entry is dropped. The current folder is saved along with it.
        Dim outd As Integer = l.IndexOf(fn)
        If outd > -1 Then
            l.RemoveAt(outd)
        End If
        l.Insert(0, fn)
        If l.Count > 10 Then
            l.RemoveAt(10)
        End If
        Settings1.defaultValue.recent = joinc(l, ct)
        Settings1.defaultValue.dir = dir
        Settings1.defaultValue.Save()
    End Sub

    Public Overrides Function niceScale(ByVal r As Double, ByRef off As Integer) As Double
        ' Rounds r up to 1, 2 or 5 times a power of ten. With 3.7, pw = 1 and the result is 5 with
        ' off 2. With 7 it is 10 with off 0. A zero range gives 1.
        If r = 0 Then off = 0 : Return 1
        Dim log, pw As Double
        log = Math.Log10(r)
        pw = Math.Pow(10, Math.Floor(log))
        If r > 5 * pw Then
            r = 10 * pw : off = 0
        ElseIf r > 2 * pw Then
            r = 5 * pw : off = 2
        ElseIf r > pw Then
            r = 2 * pw : off = 1
        Else
            r = pw : off = 0
        End If
        Return r
    End Function

    Public Overrides Function unsciU(ByVal v As String, ByVal ch As extch) As Double
        ' Parses the text and applies the channel's scaling.
        Return ch.mul(unsci(v))
    End Function

    Public Overrides Function unsci(ByVal v As String) As Double
        ' Swaps del2 for pe and removes unit1 before parsing. A bare "-" means 0 and a bare "+"
        ' means 99999.
        v = v.Replace(del2, pe).Replace(unit1, "")
        If v = "-" Then Return 0
        If v = "+" Then Return 99999
        Dim x As Char, y As Integer
        For Each x In v
            ' Only the first letter matters. If it is in sciStr at index y, the value is scaled by
            ' 10^(3y-9): y = 4 multiplies by 1000, the reverse of sciString. A letter not in
            ' sciStr leaves the value unscaled.
            If Char.IsLetter(x) Then
                For y = 0 To sciStr.Length - 1
                    If sciStr(y) = x Then
                        Return pval(v) * Math.Pow(10, y * 3 - 9)
                    End If
                Next
                Return pval(v)
            End If
        Next
        Return pval(v)
    End Function

    Public Overrides Function getmy(ByVal s As String) As Object
        Select Case s
            Case "saved"
                Return Settings1.defaultValue.recent
            Case "lastapp"
                Return Settings1.defaultValue.baud
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Scales v by 1000^x and appends sciStr(x+3). Example: 4700 gives x = 1, "4.7" and sciStr(4),
    ''' while 0.05 gives x = -1, "50" and sciStr(2). Values in [0.2, 1) print unscaled with no
    ''' prefix. fmt is a pattern ({0} the number, {1} the prefix) or else the unit after them:
    ''' 0.0025 with "s" gives "2.5ms".
    ''' </summary>
    Public Overrides Function sciString(ByVal v As Double, ByVal fmt As String, Optional ByVal n As Integer = 3) As String
        Try
            ' A fmt with no {0 placeholder is treated as a unit and appended after the number and
            ' prefix.
            If Not fmt.Contains("{0") Then fmt = "{0:0.###}{1}" & fmt
            Dim x As Integer
            Dim v0 As Double = Math.Abs(v)
            ' NaN and magnitudes below 1e-9 give gU, and magnitudes above 1e12 give inf. This
            ' keeps x + 3 between 0 and 7, so sciStr needs eight entries.
            If Double.IsNaN(v) Or v0 < 0.000000001 Then
                Return gU
            End If
            If v0 > 1000000000000 Then Return inf
            If v0 < 1 And v0 >= 0.2 Then Return String.Format(fmt, CDec(v), "")
            x = CInt(Math.Floor(Math.Floor(Math.Log10(v0)) / 3))
            Dim v1 = v / Math.Pow(10, 3 * x)
            Return String.Format(fmt, CDec(v1), sciStr(x + 3))
        Catch ex As Exception
        End Try
        Return gU
    End Function

    Public Overrides Function getunit(ByVal v As Double) As Integer
        ' Returns the index of the 1000-step range holding v. Index i starts at 10^(3i-9): 0.005
        ' gives 2 and 2500 gives 4. Everything below 1e-6, negatives included, gives 0.
        Select Case v
            Case Is < 0.000001 : Return 0
            Case Is < 0.001 : Return 1
            Case Is < 1 : Return 2
            Case Is < 1000 : Return 3
            Case Is < 1000000 : Return 4
            Case Is < 1000000000 : Return 5
            Case Else : Return 6
        End Select
    End Function
End Class
