' Decodes words that a background thread polls from an external data array into a ring of decoded
' items indexed modulo 12800, and shows them as a packet list, a timing chart and a detail panel.
' The receive thread writes at tp while the paint handlers read forward from tl. upd moves tl to a
' trigger match when connected, and the scroll bars move it through seekpos when not. Channel and
' trigger definitions travel as text: the editor controls rebuild the text in channelsTB or
' TriggerTB, whose TextChanged handlers parse it back, and each box's Tag picks whether the
' editors are rebuilt as well. The shared protocols dictionary, filled while channels are parsed,
' decides which rows the timing chart draws.
Imports System.Collections.Generic
Imports System.Threading

Public Class Protocol

    ''' <summary>
    ''' Set by packetP_Paint as a count of visible packet rows; packetP_Click rejects row offsets
    ''' above it.
    ''' </summary>
    Dim timing_x_screen As Integer
    ''' <summary>
    ''' Number of 20-pixel rows that fit in packetP, minus one; findtrig starts its search this many
    ''' entries (plus one) behind tp.
    ''' </summary>
    Dim timer_y_start As Integer
    Dim timer_y_end As Integer
    ''' <summary>
    ''' Time in nanoseconds of the selected item, or 0 when nothing is selected; refreshed on every
    ''' timing paint.
    ''' </summary>
    Shared timing_x_nsecget As Long
    Dim hitcount As Integer
    Dim hits() As Rectangle

#Region "decoded"

    ''' <summary>
    ''' One slot of the receive ring; receive overwrites its fields in place, so slots are allocated
    ''' once and reused.
    ''' </summary>
    Private Class bc    'decoded item
        Public chni As Integer
        Public bitnum As Integer
        Public pktn As Integer
        Public tbase As Long
        Public traw As Long
        Public nsec As Long
        Public msec As Double
        Shared digfnt As Font = New Font("courier new", 10)
        Shared selpen As New Pen(Color.Red, 10)
        Shared backPen As New Pen(Color.Black, 10)
        ''' <summary>
        ''' Seeds placeholder values from the slot index, e.g. pkt 3 gives nsec 30, bitnum 36 and
        ''' chni 3, until receive overwrites the slot.
        ''' </summary>
        Public Sub New(ByVal pkt As Integer)
            Me.nsec = pkt * 10
            Me.bitnum = pkt * 12
            Me.chni = pkt Mod 10
        End Sub
    End Class
    ''' <summary>
    ''' Ring of decoded items; nxt keeps every ring index in 0..12799.
    ''' </summary>
    Dim decoded() As bc
    ''' <summary>
    ''' Index into decoded of the item picked in either panel, or -1 for none.
    ''' </summary>
    Public selectedF As Integer 'selected decoded pix
    ''' <summary>
    ''' Ring index of the first item drawn in both panels.
    ''' </summary>
    Dim tl As Integer
    ''' <summary>
    ''' Ring index where receive writes the next item; packetP_Paint stops drawing when it reaches
    ''' it.
    ''' </summary>
    Dim tp As Integer
    ''' <summary>
    ''' Running packet number, incremented once per decoded word and copied into pktn.
    ''' </summary>
    Dim tr As Integer
#End Region

#Region "protocol"
    ''' <summary>
    ''' Started by startrec and aborted by del or by a later startrec.
    ''' </summary>
    Dim rec As Thread                   'receive thread
    Dim ext1 As vpwidget.extch
    Dim ext2 As vpwidget.extch
    ''' <summary>
    ''' Source array that receive copies words from; chosen in startrec.
    ''' </summary>
    Dim ed1 As vpwidget.ExtData.extArray

    Dim running As Boolean
    ''' <summary>
    ''' Width of one time division in nanosecond units as computed in timingP_Paint; the chart spans
    ''' five of them.
    ''' </summary>
    Dim lastvl2 As Long = 10000
    ''' <summary>
    ''' Low 8 bits of the last changed value of ext1, which is the number of words copied in that
    ''' batch.
    ''' </summary>
    Dim laste1 As Integer   'last extension 1 read (top of list)
    Dim linecount As Integer    'last line count

#End Region


#Region "variables saved"
    Dim ed2 As New vpwidget.ExtData.extArray(vpwidget.globals.d) 'saved buffers
    Dim timing_firstnsec As Long    'of first byte decoded
    Dim timing_lastnsec As Long    '... last
    Dim trig As ba

    ' protocol
    Shared protocols As New Dictionary(Of Integer, pc)
    ''' <summary>
    ''' Hit rectangles checked by timingP_Click; index i is taken as the offset from tl, and the
    ''' paint loop stops after 1000 items so offsets stay within these 1001 slots.
    ''' </summary>
    Shared pktrects(1000) As Rectangle
#End Region

    ''' <summary>
    ''' The panels are wrapped in NonFlickerPanel before handlers are attached, so the Click
    ''' handlers are added by hand to the new instances. The ring is filled before startrec, because
    ''' the receive thread writes into existing slots.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        TriggerP = New vpwidget.NonFlickerPanel(TriggerP)
        dP = New vpwidget.NonFlickerPanel(dP)
        channelsP = New vpwidget.NonFlickerPanel(channelsP)
        timingP = New vpwidget.NonFlickerPanel(timingP)
        packetP = New vpwidget.NonFlickerPanel(packetP)
        AddHandler timingP.Click, AddressOf timingP_Click
        AddHandler packetP.Click, AddressOf packetP_Click
        ReDim decoded(12800)
        For i As Integer = 0 To 12800
            decoded(i) = New bc(i)
        Next
        selectedF = -1
        channelsTB.Text = ""
        TriggerTB.Text = ""
        startrec()
    End Sub

    ''' <summary>
    ''' One protocol line of a channel, created while a channel is parsed and registered in the
    ''' shared protocols dictionary under its display number.
    ''' </summary>
    Private Class pc     'protocol channel
        Public col As Color
        Public caption As String
        Public def As String
        Public nm As String
        Public pi As String
        Public tr As Boolean
        Public en As Boolean
        Public disno As Integer

        Public Sub New(ByVal clr As Color, ByVal capt As String, ByVal dnm As String, _
        ByVal dis As Integer, ByVal pdev As Boolean, ByVal pt As Boolean, ByVal p As String)
            Dim def As Color
            ' def is never assigned, so it holds the default Color; a channel line with no color
            ' name therefore draws in white.
            col = If(clr = def, Color.White, clr)
            backp = New Pen(col)
            backb = New SolidBrush(col)
            caption = capt
            nm = dnm
            disno = dis
            en = pdev
            tr = pt
            pi = p
        End Sub
        ''' <summary>
        ''' Pen and brush built from col in the constructor; timingP_Paint fills the caption box
        ''' with backb.
        ''' </summary>
        Public backp As Pen
        Public backb As SolidBrush

        ''' <summary>
        ''' Vertical position of this line's row in the timing chart, or -1 when the line is
        ''' disabled; set on every timing paint.
        ''' </summary>
        Public px As Integer
    End Class
    ''' <summary>
    ''' One named channel parsed from a segment of the channel text, holding its protocol lines and
    ''' parameter values.
    ''' </summary>
    Private Class ch    'channel
        Public name As String
        Public pars As String
        Public def As Boolean  'default
        Public coll As New List(Of pc) 'channels
        Public pcs As New Dictionary(Of String, String)    'parameters

        ''' <summary>
        ''' The first character of dnm is a flag: "+" marks the channel as default, which enables
        ''' its visible lines, and is cut from the name. Display numbers continue from
        ''' protocols.Count, so lines of later channels follow those already registered.
        ''' </summary>
        Public Sub New(ByVal dnm As String, ByVal p As Dictionary(Of String, String))
            name = dnm.Substring(1)
            def = (dnm(0) = "+"c)
            Dim disno As Integer = protocols.Count
            Dim defcol As Color
            For Each k As KeyValuePair(Of String, String) In p 'keys
                Select Case k.Key
                    ' The PARAMS entry is kept verbatim and never becomes a protocol line.
                    Case "PARAMS"
                        pcs(k.Key) = k.Value
                    Case Else
                        ' Example: a value of "-12 (Red)" gives sign "-", digits "12" and color
                        ' "Red", so pcs holds the absolute number returned by vali, and the line
                        ' is created hidden (tr False) and disabled, with pi "12".
                        Dim re As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(k.Value, _
                        "([+-])?(\d*)\s*(?:\((.*)\))?")
                        If re.Groups(2).Value > String.Empty Then pcs(k.Key) = Math.Abs(vpwidget.globals.vali(k.Value)).ToString
                        ' Entries without a parenthesized part keep only their number and create
                        ' no protocol line.
                        If re.Groups(3).Value = String.Empty Then Continue For
                        Dim vis As Boolean = re.Groups(1).Value <> "-" ' visible
                        If Not re.Success Then Throw New Exception("data format problem in packet details: " & k.Value)
                        Dim cname = re.Groups(3).Value
                        ' vis And Me.def enables the line only when it is visible and the channel
                        ' is a default one.
                        Dim nc As New pc(If(cname > String.Empty, Drawing.Color.FromName(cname), defcol), k.Key, "", _
                        disno, vis And Me.def, vis, re.Groups(2).Value)
                        coll.Add(nc)
                        protocols(disno) = nc
                        disno += 1
                End Select
            Next
            ' pars is built as tab, key, CRLF, value for every parameter; each line's def then
            ' holds the channel name followed by this text.
            pars = String.Empty
            For Each k As KeyValuePair(Of String, String) In pcs
                pars &= vbTab & k.Key & vbCrLf & k.Value
            Next
            For Each item As pc In coll
                item.def = Me.name & pars
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Holds the parsed channel list and moves it between text and the editor controls in
    ''' channelsP.
    ''' </summary>
    Class channelsC
        Dim ch As New List(Of ch)
        ''' <summary>
        ''' Captions of every protocol line, channel by channel in parse order.
        ''' </summary>
        Public Function all() As String()
            Dim r As New List(Of String)
            For Each k As ch In ch
                For Each line As pc In k.coll
                    r.Add(line.caption)
                Next
            Next
            Return r.ToArray
        End Function
        Public Function tostr() As String
            Dim res As New List(Of String)
            For Each k As ch In ch
                res.Add(k.seg)
            Next
            Return vpwidget.globals.joinc(res, vbCrLf)
        End Function
        ''' <summary>
        ''' protocols is cleared along with the channel list so display numbering starts again at 0
        ''' for the new text.
        ''' </summary>
        Public Sub parse(ByVal s As String)
            Dim chname As String = String.Empty
            ch.Clear()
            protocols.Clear()
            For Each str As String In vpwidget.globals.d.cfg.splitparens(s)
                Dim lst As Dictionary(Of String, String) = vpwidget.globals.d.cfg.parsenamedetail(str, chname)
                ch.Add(New ch(chname, lst))
            Next
        End Sub

        ''' <summary>
        ''' Lays out one header row, then per channel a default checkbox followed by one row per
        ''' protocol line: caption label (tag N), color box (tag c), trigger checkbox (tag t) and,
        ''' when the channel has a parameter named like the caption, a parameter pair. tocmd relies
        ''' on this control order and on the first letter of each tag.
        ''' </summary>
        Sub togui(ByVal p As Protocol)
            Dim b As Font
            Dim j, inc, w As Integer
            Dim k As Label
            Dim m, cb As CheckBox
            Dim t As TextBox
            Dim pt As New Point
            Dim en As Boolean
            Dim pan As Panel = p.channelsP

            inc = 22
            Dim defwidth0 As Integer = 40
            Dim defwidth As Integer = 70
            ' With the widths below this is 40 + 2 * (70 + 40) = 260; extra parameters are placed
            ' at 260 - 40 = 220.
            Dim totwidth As Integer = defwidth0 + 2 * (defwidth + defwidth0)
            pan.Controls.Clear()
            k = New Label
            b = New Font(k.Font, FontStyle.Bold)
            For Each str As String In "Name|Color|enabled|cap.|color".Split("|"c)
                k = New Label
                k.Text = str
                k.Font = b
                k.Location = pt
                pan.Controls.Add(k)
                ' Header widths come out as 40, 70, 70, 40, 70 for the five captions.
                w = If(j = 0, defwidth0, If(j = 1 Or j = 2 Or j = 4, defwidth, defwidth0))
                k.Width = w
                pt.X += w
                j += 1
            Next
            pt.Y += 20
            For Each pch As ch In ch
                pt.X = 0
                m = New CheckBox
                m.Font = b
                m.Checked = pch.def
                ' Editors of a channel's lines are enabled only while the channel is default.
                en = pch.def
                m.Text = pch.name
                m.Tag = "C" & 0
                AddHandler m.Click, AddressOf p.tocmd
                m.Location = pt
                m.Width = defwidth + 20
                pan.Controls.Add(m)
                pt.Y += (inc + 2)
                For Each pc As pc In pch.coll
                    pt.X = defwidth0
                    k = New Label
                    k.Text = pc.caption
                    k.Tag = "N" & j
                    k.Location = pt
                    k.BackColor = pc.col
                    k.Height = 16
                    k.ForeColor = Color.White
                    k.Width = defwidth
                    pan.Controls.Add(k)
                    pt.X = k.Right
                    t = New TextBox
                    ' Comparing with Nothing compares against the default Color.
                    t.Text = If(pc.col = Nothing, String.Empty, pc.col.Name)
                    t.Tag = "c" & j
                    AddHandler t.Leave, AddressOf p.tocmd
                    t.Location = pt
                    t.Enabled = en
                    t.Width = defwidth
                    pan.Controls.Add(t)
                    pt.X = t.Right
                    cb = New CheckBox
                    cb.Checked = pc.tr
                    cb.Tag = "t" & j
                    AddHandler cb.Click, AddressOf p.tocmd
                    pt.X += 10
                    cb.Location = pt
                    cb.Enabled = en
                    cb.Width = defwidth0 - 10
                    pan.Controls.Add(cb)
                    pt.X = cb.Right
                    If pch.pcs.ContainsKey(pc.caption) Then
                        addrange(pan, pt, pc.caption, pc.pi, j, en, defwidth, p)
                    End If
                    pt.Y += inc
                Next
                ' Parameters that do not belong to a protocol line are listed below the channel's
                ' lines; keys pc.lookup finds in the channel's lines were already shown beside
                ' their line.
                For Each k1 As KeyValuePair(Of String, String) In pch.pcs
                    If pc.lookup(pch.coll, k1.Key) Then Continue For
                    pt.X = totwidth - defwidth0
                    addrange(pan, pt, k1.Key, k1.Value, j, en, defwidth, p)
                    pt.Y += inc
                Next
            Next
        End Sub
        ''' <summary>
        ''' Adds a parameter label (tag p) and text box (tag P); the box reports each keystroke to
        ''' tocmd. pt is a Point structure passed ByVal, so moving it here does not change the
        ''' caller's position, and the caller advances Y itself.
        ''' </summary>
        Private Sub addrange(ByVal p As Panel, _
        ByVal pt As Point, _
        ByVal caption As String, _
        ByVal tex As String, _
        ByVal j As Integer, _
        ByVal en As Boolean, _
        ByVal w As Integer, _
        ByVal pr As Protocol)
            Dim k As New Label
            k.Text = caption
            k.Tag = "p" & j
            k.Location = pt
            k.Enabled = en
            k.Width = w
            p.Controls.Add(k)
            pt.X = k.Right
            Dim t As New TextBox
            t.Text = tex
            t.Tag = "P" & j
            AddHandler t.TextChanged, AddressOf pr.tocmd
            t.Location = pt
            t.Width = w
            t.Enabled = en
            p.Controls.Add(t)
            pt.X = t.Right
        End Sub
    End Class
    ''' <summary>
    ''' Shared across instances, like protocols, so parsing channels in one window replaces the
    ''' definitions seen by all.
    ''' </summary>
    Public Shared channels As New channelsC

    Partial Private Class ba
        Public ser As String
        Public cmd As String
        Public delay_val As Integer
        Public delay_pkts As Integer
        Public port As Integer
        Public detail As Integer
        Public [nothing] As Boolean
        Public alt As ba
        Public par As Boolean
        Public lst As List(Of ba)
        Public z As Double
        Public zn As Integer        'number of header fields in parse, plus one and signed as buffer for data
        Public pn As Integer
        Public port_next_step As Integer
        Public Sub New(ByVal pser As String, ByVal pcmd As String, ByVal pport As Integer)
            Me.parse(pser, pcmd, pport)
        End Sub

        Friend Class bf
            Inherits Exception
            Public Sub New(ByVal s As String)
                MyBase.New(s)
            End Sub
        End Class
        ''' <summary>
        ''' Builds one tab-joined description, recursing into the list and the else branch, and
        ''' yields "&lt;nothing&gt;" when no part applies.
        ''' </summary>
        Public Overrides Function toString() As String
            Dim res As New List(Of String)
            If Me.detail = -1 Then res.Add("trigger=any bit")
            If Me.nothing Then res.Add("Action: Nothing")
            If Me.delay_pkts > 0 Then res.Add(String.Format("{0} sec delay, for {1} packets", Me.delay_val, Me.delay_pkts))
            If Me.port > -1 Then res.Add("decode=" & Me.port)
            If Not Me.lst Is Nothing Then
                res.Add("<list>")
                For Each item As ba In Me.lst
                    res.Add(item.toString)
                Next
                res.Add("</list>")
            End If
            If Not Me.alt Is Nothing Then
                res.Add("<else>")
                res.Add(Me.alt.toString)
            End If
            If res.Count = 0 Then res.Add("<nothing>")
            Return vpwidget.globals.joinc(res, vbTab)
        End Function
    End Class

    Private Class hitrect
        Public outer As Rectangle
        Public inner As Rectangle
        Public index As Integer
    End Class

    ''' <summary>
    ''' Node of the trigger tree rebuilt by trigcmd: link chains the next element, and alts holds
    ''' branches for a group.
    ''' </summary>
    Private Class be    'trigger element
        Public vals As New Dictionary(Of String, String)
        Public link As be
        Public alts As List(Of be)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the source values; when the source has none, default entries are written instead,
        ''' one taken from the caption of protocol 0 when protocols has any entry.
        ''' </summary>
        Public Sub New(ByVal src As be)
            If src.vals.Count > 0 Then
                For Each kv As KeyValuePair(Of String, String) In src.vals
                    vals(kv.Key) = kv.Value
                Next
            Else
                vals("") = If(protocols.Count > 0, protocols(0).caption, "")
                vals("") = vbCrLf
                vals("") = ""
                vals("") = ""
                vals("") = ""
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Stops the receive thread; the abort surfaces as an exception inside receive and ends its
    ''' loop.
    ''' </summary>
    Public Sub del()
        rec.Abort()
    End Sub

    ''' <summary>
    ''' Any running receive thread is aborted before a new one is made. When several data channels
    ''' have an array, the loop keeps the last one as ed1.
    ''' </summary>
    Private Sub startrec()
        ext1 = vpwidget.globals.d.dat.lookup("", False)
        ext2 = vpwidget.globals.d.dat.lookup("", False)
        If rec IsNot Nothing Then
            rec.Abort()
        End If
        rec = New Thread(AddressOf receive)
        For i As Integer = 0 To vpwidget.globals.d.dat.ch.Count - 1
            If vpwidget.globals.d.dat.ch(i).arrayC > -1 Then
                ed1 = vpwidget.globals.d.dat.array(vpwidget.globals.d.dat.ch(i).arrayC)
            End If
        Next
        rec.Start()
    End Sub

    ''' <summary>
    ''' Polls ext1 every 10 ms while the device is running and copies the batch in ed1 into the ring
    ''' each time the value changes.
    ''' </summary>
    Private Sub receive()
        Dim w, n As Integer
        Dim lastt, hdr As Long
        Dim i, last As Integer
        Dim prevhdr, curbase As Long
        Dim ticks As Integer
        Dim wrap As Long
        Try
            While vpwidget.globals.extd.running
                Thread.Sleep(10)
                n = ext1.getint()
                If Not vpwidget.globals.d.connected Then
                    ' Forgetting the last value while disconnected makes the first value read
                    ' after reconnecting count as new even if unchanged.
                    last = -1
                ElseIf n <> last Then
                    last = n
                    n = n And 255
                    laste1 = n
                    If n <> 0 Then
                        For i = 0 To n - 1
                            With decoded(tp)
                                ' Word layout, e.g. &H4C05: bits 0-9 give bitnum 5, bits 10-13
                                ' give chni 3 and bits 14 and up (18 bits) give ticks 1.
                                w = ed1.data(i)
                                .bitnum = w And 1023
                                .chni = w >> 10 And 15
                                ticks = (w >> 14) And &H3FFFF
                                ' Channel 0 words carry the coarse time: bitnum with its low two
                                ' bits cleared, shifted left 16, e.g. bitnum 7 gives 4 << 16 =
                                ' 262144.
                                If .chni = 0 Then
                                    hdr = (.bitnum - (.bitnum And 3)) << 16
                                    ' A header falling back to 0 after a nonzero one adds 1024 <<
                                    ' 16 = 67108864, one step past the largest header of 1020 <<
                                    ' 16.
                                    If hdr = 0 And prevhdr > 0 Then
                                        wrap += 67108864
                                    End If
                                    prevhdr = hdr
                                    curbase = wrap + hdr
                                End If
                                .traw = curbase + ticks
                                ' Ticks hold 18 bits, so a time lower than the previous item is
                                ' taken as a tick rollover and moved up one full range of 262144.
                                If .traw < lastt Then
                                    .traw += 262144
                                End If
                                lastt = .traw
                                tr += 1
                                .pktn = tr
                                .tbase = curbase
                                ' Multiplies before dividing to keep integer precision, e.g. traw
                                ' 1000 with propclk 64000000 gives 1000 * 64000000 \ 64000000 =
                                ' 1000 ns.
                                .nsec = .traw * 1000000L * 64L \ vpwidget.globals.extd.propclk
                                .msec = .nsec / 1000000.0
                                timing_lastnsec = .nsec
                            End With
                            ' On each pass through slot 0 the first time is kept if unset,
                            ' otherwise taken from slot 1, the oldest item still in the ring.
                            If tp = 0 Then
                                timing_firstnsec = If(timing_firstnsec = 0, timing_lastnsec, decoded(1).nsec)
                            End If
                            tp = nxt(tp, 1)
                        Next
                        ' Writes 0 back to ext1's address once the batch has been copied.
                        vpwidget.globals.extd.send(ext1.addr, 0, True)
                    End If
                End If
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ring step modulo 12800; adding 12799 steps back one, e.g. nxt(0, 12799) = 12799 and nxt(5,
    ''' 12799) = 4.
    ''' </summary>
    Private Function nxt(ByVal a As Integer, ByVal n As Integer) As Integer
        Return (a + n) Mod 12800
    End Function

    ''' <summary>
    ''' Places tl so that a screenful of the newest items is shown, e.g. tp 10 and timer_y_start 20
    ''' give 12789. With a trigger it walks back up to 101 items from there and stops at the first
    ''' one trig.match accepts, returning False and leaving tl alone when none does.
    ''' </summary>
    Private Function findtrig() As Boolean
        If trig Is Nothing Then
            tl = nxt(tp, 12800 - timer_y_start - 1)
            Return True
        End If
        Dim i As Integer = nxt(tp, 12800 - timer_y_start - 1)
        For j As Integer = 0 To 100
            If trig.match(decoded, i) Then
                tl = i
                Return True
            End If
            i = nxt(i, 12799)
        Next
        Return False
    End Function

    Private Sub dP_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles dP.Paint
        If selectedF = -1 Then
            e.Graphics.DrawString("", Me.Font, Brushes.Black, 0, 0)
            Return
        End If
        With decoded(selectedF)
            .draw(0, e.Graphics, True, 2, 0, 0, 0, 0)
        End With
    End Sub

    ''' <summary>
    ''' Fixed scroll position written into both scroll bars by resetscroll.
    ''' </summary>
    Private Function scrollpos() As Integer
        Return 100000
    End Function

    ''' <summary>
    ''' Maps a scroll value in 0..1000000 onto the captured time range, e.g. 500000 with first 0 and
    ''' last 2000000 ns gives t 1000000. tl becomes the first item after one that is earlier than t
    ''' whose time exceeds t. Ignored while connected, since findtrig positions tl then.
    ''' </summary>
    Private Sub seekpos(ByVal pos As Integer)
        If vpwidget.globals.d.connected Then
            Return
        End If
        Dim i, j As Integer
        Dim t As Long = CLng(pos / 1000000.0 * (timing_lastnsec - timing_firstnsec) + timing_firstnsec)
        For j = 0 To 12800
            If decoded(j).nsec < t Then
                For i = j To 12800
                    If decoded(i).nsec > t Then
                        tl = i
                        upd()
                        Return
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws a row per enabled protocol line, then a five-division grid from decoded(tl).nsec, then
    ''' every item up to the end of that window, capped at 1000 items.
    ''' </summary>
    Private Sub timingP_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles timingP.Paint
        Dim y As Integer
        Dim span, tend As Long
        Dim g As Graphics = e.Graphics
        Dim rowh As Integer
        Dim pn As Pen
        Dim lx, x, n, py As Integer
        Dim xscale As Double
        Dim r As Rectangle
        r = New Rectangle
        lastvl2 = CLng(vpwidget.globals.extd.allgraphs(0).timeDiv * 1000000.0)
        Dim rx As Integer
        Dim tstart As Long
        Dim ytop As Integer = 25
        y = ytop
        rowh = 20
        lx = 50
        rx = timingP.Width - 1
        r.Width = 40
        r.X = 5
        r.Height = rowh - 2
        For Each item As pc In protocols.Values
            ' Disabled lines get px -1 and no row, so the enabled rows stay packed.
            If Not item.en Then
                item.px = -1
            Else
                r.Y = y
                g.FillRectangle(item.backb, r)
                g.DrawString(item.caption, Me.Font, Brushes.White, r.X, y)
                item.px = y
                y += rowh
            End If
        Next
        y += 2
        tstart = decoded(tl).nsec
        tend = tstart + 5 * lastvl2
        If tend < tstart Then
            Return
        End If
        span = tend - tstart
        span = If(span <= 0, 1, span)
        ' Pixels per nanosecond, e.g. a 551-pixel panel (lx 50, rx 550) and lastvl2 1000 give 500
        ' / 5000 = 0.1.
        xscale = (rx - lx) / span
        ytop -= 5
        y += 5
        g.DrawString("" & vpwidget.globals.extd.allgraphs(0).timeStr & "", Me.Font, Brushes.Black, lx + (rx - lx) \ 5 - 20, 5)
        If selectedF = -1 Then
            timing_x_nsecget = 0
            g.DrawString(String.Format("", decoded(tl).msec), Me.Font, Brushes.Black, lx - 30, y)
        Else
            timing_x_nsecget = decoded(selectedF).nsec
            x = CInt(lx + (rx - lx) * (timing_x_nsecget - tstart) / span)
            g.DrawLine(Pens.Red, x, ytop, x, y)
            g.DrawString(String.Format("", decoded(selectedF).msec), Me.Font, Brushes.Black, x - 30, y)
        End If
        pn = New Pen(Color.Gray, 1)
        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        g.DrawLine(pn, 0, ytop, rx, ytop)
        g.DrawLine(pn, 0, y, rx, y)
        For n = 0 To 5
            x = lx + (rx - lx) * n \ 5
            g.DrawLine(pn, x, ytop, x, y)
        Next
        pn.Dispose()
        x = tl
        y = 0
        ' y counts the items drawn here and is kept in linecount for timingP_Click.
        Do While decoded(x).nsec < tend And y < 1000
            decoded(x).draw(y, e.Graphics, x = selectedF, 0, py, tstart, xscale, lx)
            x = nxt(x, 1)
            y += 1
        Loop
        linecount = y
    End Sub

    ''' <summary>
    ''' Lists items from tl at 20-pixel rows below a 25-pixel header until it reaches tp or the next
    ''' row would pass the panel bottom.
    ''' </summary>
    Private Sub packetP_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles packetP.Paint
        Dim i As Integer = tl
        Dim row As Integer
        Dim y As Integer = 25
        ' Recomputed on every paint, so a resized panel changes how far back findtrig starts.
        timer_y_start = packetP.Height \ 20 - 1
        timing_x_screen = 0
        While i <> tp
            decoded(i).draw(row, e.Graphics, i = selectedF, 1, y, 0, packetP.Width - 10, 0)
            row += 1
            y += 20
            i = nxt(i, 1)
            If y + 20 > packetP.Height Then
                Exit While
            End If
            timing_x_screen += 1
        End While
    End Sub

    ''' <summary>
    ''' Rebuilds the channel text from the editor controls in the order togui added them: a C
    ''' checkbox opens a channel, N supplies the line caption, c its color and t closes the line
    ''' item, and a following P box either extends that item when its p caption matches the line or
    ''' adds a separate parameter.
    ''' </summary>
    Private Sub tocmd(ByVal sender As Object, ByVal e As EventArgs)
        Dim col As String
        Dim en, started As Boolean
        Dim chans As New List(Of String)
        Dim items As New List(Of String)
        Dim nm, pnm, tg As String
        Dim ctl As Control
        Dim head As String = String.Empty
        nm = String.Empty
        col = String.Empty
        pnm = String.Empty
        For Each c As Control In channelsP.Controls
            If c.Tag IsNot Nothing Then
                tg = CStr(c.Tag).Substring(0, 1)
                Select Case tg
                    Case "C"
                        If started Then
                            chans.Add(String.Format("", head, vpwidget.globals.joinc(items, vbCrLf)))
                            items.Clear()
                        End If
                        started = True
                        head = String.Format("", If(CType(c, CheckBox).Checked, "+", "Y"), c.Text)
                    Case "N"
                        nm = c.Text
                    Case "p"
                        pnm = c.Text
                    Case ""
                        ctl = c
                    Case "t"
                        en = CType(c, CheckBox).Checked
                        items.Add(String.Format("", nm, If(en, String.Empty, "Y"), col))
                    Case "c"
                        col = c.Text
                    Case "P"
                        If nm = pnm Then
                            ' The last item is the line just closed by its trigger checkbox, so it
                            ' is replaced by a version carrying the parameter.
                            items.RemoveAt(items.Count - 1)
                            items.Add(String.Format("", nm, If(en, String.Empty, "Y"), c.Text, col))
                        Else
                            items.Add(String.Format("", pnm, c.Text))
                        End If
                End Select
            End If
        Next
        chans.Add(String.Format("", head, vpwidget.globals.joinc(items, vbCrLf)))
        tg = CStr(CType(sender, Control).Tag)
        ' Channel and color edits ask for mode 0, which rebuilds the editors; other edits use mode
        ' 1, which only parses and so keeps the control being edited. The Tag returns to 0 after
        ' the text is set.
        channelsTB.Tag = If(tg.StartsWith("C") Or tg.StartsWith("c"), 0, 1)
        channelsTB.Text = vpwidget.globals.joinc(chans, vbCrLf)
        channelsTB.Tag = 0
    End Sub

    ''' <summary>
    ''' Repositions tl on a trigger only while connected, then repaints all three panels.
    ''' </summary>
    Public Sub upd()
        If vpwidget.globals.d.connected Then
            findtrig()
        End If
        timingP.Refresh()
        packetP.Refresh()
        dP.Refresh()
    End Sub

    Private Sub packetP_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Integer row under the click less the header row, e.g. Y 70 gives 70 \ 20 - 1 = 2,
        ' selecting nxt(tl, 2); rows outside 0..timing_x_screen clear the selection.
        Dim row As Integer = CType(e, MouseEventArgs).Y \ 20 - 1
        selectedF = If(row < 0 Or row > timing_x_screen, -1, nxt(tl, row))
        upd()
    End Sub

    ''' <summary>
    ''' Selects the item whose hit rectangle contains the click, its index taken as the offset from
    ''' tl; a click outside every rectangle clears the selection.
    ''' </summary>
    Private Sub timingP_Click(ByVal sender As Object, ByVal e As EventArgs)
        For i As Integer = 0 To linecount
            If pktrects(i).Contains(CType(e, MouseEventArgs).Location) Then
                selectedF = nxt(tl, i)
                upd()
                Return
            End If
        Next
        selectedF = -1
        upd()
    End Sub

    ''' <summary>
    ''' Rebuilds the trigger tree from the TriggerP controls, whose tags are a two-character prefix
    ''' followed by a group number. Only the control that raised the event (stag) triggers insert,
    ''' delete or group actions. lists maps a group number to the node that owns its alternatives.
    ''' </summary>
    Private Sub trigcmd(ByVal sender As Object, ByVal e As EventArgs)
        Dim cur As be
        Dim changed As Boolean
        Dim lastn As Integer
        Dim nb As be
        Dim pre As String
        Dim lists As Dictionary(Of Integer, be)
        Dim skip As Boolean
        Dim src As Control
        Dim stag As String
        Dim grp, root As be
        Dim n As Integer
        Try
            src = CType(sender, Control)
            stag = CStr(src.Tag)
            lastn = -1
            cur = New be
            root = cur
            lists = New Dictionary(Of Integer, be)
            For Each c As Control In TriggerP.Controls
                If c.Tag IsNot Nothing Then
                    n = vpwidget.globals.vali(CStr(c.Tag).Substring(2))
                    pre = CStr(c.Tag).Substring(0, 2)
                    If pre = "" Then
                        cur = New be
                        lists(n).link = cur
                        skip = False
                    ElseIf n <> lastn Or pre = "" Or pre = "" Then
                        ' After a delete or group insertion skip is set, so the next element
                        ' reuses the current node rather than linking a new one.
                        If Not skip Then
                            cur.link = New be
                            cur = cur.link
                        End If
                        lastn = n
                        skip = False
                    End If
                    Select Case pre
                        Case ""
                            If stag = CStr(c.Tag) Then
                                nb = New be(cur)
                                cur.link = nb
                                cur = nb
                                changed = True
                            End If
                        Case ""
                            If stag = CStr(c.Tag) Then
                                skip = True
                                cur.vals.Clear()
                                changed = True
                            End If
                        Case ""
                            If stag = CStr(c.Tag) Then
                                changed = True
                                grp = New be
                                grp.alts = New List(Of be)
                                nb = New be(cur)
                                grp.alts.Add(nb)
                                nb = New be(nb)
                                grp.alts.Add(nb)
                                cur.link = grp
                                grp.link = New be
                                cur = grp.link
                                skip = True
                            End If
                        Case ""
                            lists(n) = cur
                            cur.alts = New List(Of be)
                            nb = New be
                            cur.alts.Add(nb)
                            cur = nb
                        Case ""
                            nb = lists(n)
                            cur = New be
                            nb.alts.Add(cur)
                        Case Else
                            If pre = "" And stag = CStr(c.Tag) Then
                                TriggerP.Controls(TriggerP.Controls.IndexOf(c) + 1).Text = If(c.Text = vbCrLf, "", If(c.Text = "", "", ""))
                            ElseIf pre = "" And stag = CStr(c.Tag) Then
                                TriggerP.Controls(TriggerP.Controls.IndexOf(c) - 1).Visible = c.Text <> ""
                            End If
                            cur.vals(pre) = c.Text
                    End Select
                End If
            Next
            ' A structural change sets mode 2 so settrigger rebuilds the editors; a value edit
            ' sets 1 so only the description is refreshed. Setting the text runs
            ' TriggerTB_TextChanged with that mode.
            TriggerTB.Tag = If(changed, 2, 1)
            TriggerTB.Text = root.tostr(String.Empty, String.Empty)
            TriggerTB.Tag = 0
        Catch ex As Exception
            vpwidget.globals.extd.errmsg(ex, "", String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Mode 1 parses without touching the editors; any other mode also rebuilds them. Parse and
    ''' layout errors are caught separately, and the message is returned for TextBox1.
    ''' </summary>
    Private Function setchannels(ByVal s As String, ByVal mode As Integer) As String
        Try
            channels.parse(s)
            If mode = 1 Then
                Return ""
            End If
            Try
                channels.togui(Me)
                Return ""
            Catch ex2 As Exception
                Return "" & ex2.Message
            End Try
        Catch ex As Exception
            Return "" & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Parses the text into trig first, so a parse failure leaves the editors unchanged. Unless
    ''' mode is 1, it then clears TriggerP and rebuilds it, keeping the height togui returns in
    ''' timer_y_end.
    ''' </summary>
    Private Function settrigger(ByVal s As String, ByVal mode As Integer) As String
        Try
            trig = New ba(String.Empty, s, 0)
            If mode = 1 Then
                Return "" & trig.toString
            End If
            Try
                TriggerP.Controls.Clear()
                timer_y_end = trig.togui(Me, Not trig.issimple())
                trig.addgui(String.Empty, Me, String.Empty, String.Empty, 0.0, String.Empty)
                trig.addgui(String.Empty, Me, String.Empty, String.Empty, String.Empty, 0.0, String.Empty)
                Return "" & trig.toString
            Catch ex2 As Exception
                Return "" & ex2.Message
            End Try
        Catch ex As Exception
            Return "" & ex.Message
        End Try
    End Function

    Private Sub TriggerTB_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TriggerTB.TextChanged
        ' The box's Tag carries the mode set by trigcmd; the status or error text is shown in
        ' TextBox1.
        TextBox1.Text = settrigger(TriggerTB.Text, CInt(TriggerTB.Tag))
        upd()
    End Sub

    Private Sub channelsTB_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles channelsTB.TextChanged
        Dim s As String = channelsTB.Text
        TextBox1.Text = setchannels(s, CInt(channelsTB.Tag))
        upd()
    End Sub

    ''' <summary>
    ''' Tag 1 marks each bar as being set by code, so the Scroll handlers skip seeking while the
    ''' values are written.
    ''' </summary>
    Private Sub resetscroll()
        listscroll.Tag = 1
        timescroll.Tag = 1
        listscroll.Value = scrollpos()
        timescroll.Value = scrollpos()
        listscroll.Tag = 0
        timescroll.Tag = 0
    End Sub

    ''' <summary>
    ''' Seeks, then mirrors the value onto the other bar, whose Tag is raised meanwhile so its
    ''' handler skips seeking again.
    ''' </summary>
    Private Sub listscroll_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles listscroll.Scroll
        If CInt(listscroll.Tag) = 0 Then
            seekpos(listscroll.Value)
            timescroll.Tag = 1
            timescroll.Value = listscroll.Value
            timescroll.Tag = 0
        End If
    End Sub

    Private Sub timescroll_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles timescroll.Scroll
        If CInt(timescroll.Tag) = 0 Then
            seekpos(timescroll.Value)
            listscroll.Tag = 1
            listscroll.Value = timescroll.Value
            listscroll.Tag = 0
        End If
    End Sub

End Class
