Imports System.IO
Imports System.Globalization
Imports System.Text

''' <summary>Result codes of the last operation (extd.stresult); 0 is success.</summary>
Public Enum stateResult
    ok = 0
    errfile
    errcompile
    errport
    errunit
End Enum

''' <summary>
''' The channels and sample data of a device (d.dat). Samples are kept in vals, a ring of maxInts
''' integers made of rows of intspacket integers: a row holds every device channel at its boffset,
''' and its last slot the time stamp. nowintidx is the start of the row being written.
''' </summary>
Public Class datac
    ''' <summary>Kinds of channel (extch.type).</summary>
    Public Enum DataType
        none = 0
        ''' <summary>A device variable, read from the sample rows.</summary>
        inden = 1
        ''' <summary>Scope frame data.</summary>
        qs = 2
        ''' <summary>Computed from another channel (decode) or by the program; never sent.</summary>
        calc = 3
        button = 4
        editCh = 5
    End Enum

    ''' <summary>Rows kept in the sample ring.</summary>
    Public Const rows As Integer = 10000

    Public ch As New List(Of extch)
    ''' <summary>The eight array sections of a packet (index = section).</summary>
    Public array As New List(Of ExtData.extArray)
    Public intspacket As Integer
    Public maxInts As Integer
    Public nowintidx As Integer
    Public numCh As Integer
    Public tmpV() As String = {}
    Public vals() As Integer = {}
    Public wrapped As Boolean
    Private myd As compilerC

    Public Sub New(ByVal d As compilerC)
        myd = d
        For i As Integer = 0 To 7
            array.Add(New ExtData.extArray(d))
        Next
    End Sub

    ''' <summary>
    ''' Removes the DC part of AC-coupled channels: their offset becomes the mean of the samples
    ''' stored so far, which getdbl subtracts.
    ''' </summary>
    Public Sub doAC()
        Dim n As Integer = If(wrapped, maxInts, nowintidx + intspacket) \ Math.Max(intspacket, 1)
        For Each c As extch In ch
            If c.acdcMode <> acdcMode.ac OrElse c.type <> DataType.inden OrElse n = 0 Then
                c.acoffset = 0
                Continue For
            End If
            Dim sum As Double = 0
            For r As Integer = 0 To n - 1
                Dim idx As Integer = r * intspacket + c.boffset
                If idx < vals.Length Then sum += vals(idx)
            Next
            c.acoffset = sum / n
        Next
    End Sub

    ''' <summary>
    ''' Sizes the sample ring for the channels and cfg and empties it: a row is every device
    ''' channel (at least varlen/4 words plus one word per array section in use) and a time slot.
    ''' </summary>
    Public Sub initData()
        numCh = ch.Count
        Dim n As Integer = 0
        For Each c As extch In ch
            If c.arrayC = -1 AndAlso c.decCh Is Nothing AndAlso c.type <> DataType.calc Then n = Math.Max(n, c.boffset + 1)
        Next
        If myd IsNot Nothing AndAlso myd.cfg IsNot Nothing Then
            Dim words As Integer = myd.cfg.varlen \ 4
            For Each a As ExtData.extArray In array
                If a.len > 0 Then words = Math.Max(words, myd.cfg.varlen \ 4 + a.boffset + 1)
            Next
            n = Math.Max(n, words)
        End If
        intspacket = n + 1
        maxInts = intspacket * rows
        ' Room for one row past the ring: links write the next row before moving to it.
        ReDim vals(maxInts + intspacket - 1)
        nowintidx = 0
        wrapped = False
    End Sub

    ''' <summary>The channel called name; with create, a missing one is added as a calc channel.</summary>
    Public Function lookup(ByVal name As String, ByVal create As Boolean) As extch
        Dim i As Integer = lookupInt(name)
        If i > -1 Then Return ch(i)
        If Not create Then Return Nothing
        Dim c As New extch(myd)
        c.name = name
        c.ecfgs = name
        c.gcfgs = name
        c.type = DataType.calc
        c.boffset = ch.Count
        ch.Add(c)
        numCh = ch.Count
        Return c
    End Function

    Public Function lookupInt(ByVal name As String) As Integer
        For i As Integer = 0 To ch.Count - 1
            If ch(i).name = name Then Return i
        Next
        Return -1
    End Function
End Class

''' <summary>
''' A channel of the device. Its raw value (device units) is in the current sample row, in an
''' array, or, for program channels, in copyV. div turns device units into user units (through
''' map when the channel has one, else through the factor in fstr) and mul back.
''' Definition text: "name [boffset] [key=value ...]" with keys type, unit, base, min, max, f
''' (fstr), arr (arrayC), addr, dec (decoded channel and bits "name:from:to").
''' </summary>
Public Class extch
    ''' <summary>The channel kinds by name (the values of datac.DataType).</summary>
    Public Enum typeE
        none = datac.DataType.none
        inden = datac.DataType.inden
        qs = datac.DataType.qs
        calc = datac.DataType.calc
        button = datac.DataType.button
        editCh = datac.DataType.editCh
    End Enum

    Public name As String = ""
    Public unit As String = ""
    Public units As String = ""
    Public type As Integer = datac.DataType.inden
    Public addr As Integer
    Public arrayC As Integer = -1
    ''' <summary>Format for display and entry: 10, 16, 2; -1 text, -2 float, -3 signed.</summary>
    Public base As Integer = 10
    Public bits As bitsC
    Public blength As Integer = 4
    Public boffset As Integer
    Public copyV As Integer
    Public decCh As extch
    Public decodeS As String = ""
    Public decV1 As Integer
    Public decV2 As Integer
    Public ecfgs As String = ""
    Public gcfgs As String = ""
    Public fstr As String = ""
    Public isframe As Boolean
    Public maxv As Double = Double.NaN
    Public minv As Double = Double.NaN
    Public newval As Boolean
    Public setVal As Integer
    Public strval As String = ""
    Public acdcMode As Integer
    ''' <summary>DC offset removed from AC-coupled channels (datac.doAC).</summary>
    Public acoffset As Double
    Public editValue As Double
    Public defaultValue As Double
    Public map() As Double
    Public newmap() As Double
    Public pgain As Double = 1
    Public vmax As Double
    Public vmin As Double
    Public pgainLabel As Double = 1
    Private myd As compilerC

    Public Sub New()
    End Sub

    Public Sub New(ByVal d As compilerC)
        myd = d
    End Sub

    Private ReadOnly Property dev As compilerC
        Get
            Return If(myd, globals.d)
        End Get
    End Property

    ''' <summary>Makes this a channel decoding bits decV1..decV2 of decCh.</summary>
    Public Sub calcdecode()
        If decCh Is Nothing Then Return
        If decV2 < decV1 Then
            Dim t As Integer = decV1 : decV1 = decV2 : decV2 = t
        End If
        type = datac.DataType.calc
        decodeS = String.Format("{0}:{1}:{2}", decCh.name, decV1, decV2)
    End Sub

    ''' <summary>Bits decV1..decV2 of v when decoding, else v.</summary>
    Public Function decode(ByVal v As Integer) As Integer
        If decCh Is Nothing AndAlso decodeS = "" Then Return v
        Dim n As Integer = decV2 - decV1 + 1
        If n >= 32 Then Return v >> decV1
        Return (v >> decV1) And ((1 << n) - 1)
    End Function

    ''' <summary>The factor of fstr: "0.5", "*0.5" and "/2" all give 0.5; empty gives 1.</summary>
    Private Function factor() As Double
        Dim f As String = fstr.Trim
        If f = "" Then Return 1
        Dim v As Double
        If f.StartsWith("/") Then
            v = globals.val(f.Substring(1))
            Return If(v = 0, 1, 1 / v)
        End If
        If f.StartsWith("*") Then f = f.Substring(1)
        v = globals.val(f)
        Return If(v = 0, 1, v)
    End Function

    ''' <summary>Device units to user units.</summary>
    Public Function div(ByVal v As Double) As Double
        If map IsNot Nothing AndAlso map.Length > 0 Then
            Dim i As Integer = CInt(Math.Floor(v))
            If i <= 0 Then Return map(0)
            If i >= map.Length - 1 Then Return map(map.Length - 1)
            Return map(i) + (map(i + 1) - map(i)) * (v - i)
        End If
        Return v * factor()
    End Function

    ''' <summary>User units to device units (inverse of div).</summary>
    Public Function mul(ByVal v As Double) As Integer
        If map IsNot Nothing AndAlso map.Length > 0 Then Return lookup(map, v)
        Return CInt(v / factor())
    End Function

    ''' <summary>The current raw value; floats (base -2) are read from their bits.</summary>
    Public Function getdbl() As Double
        Dim i As Integer = getint()
        If base = -2 Then Return BitConverter.ToSingle(BitConverter.GetBytes(i), 0)
        Return i - acoffset
    End Function

    ''' <summary>
    ''' The current raw value: decoded from decCh, element 0 of its array, the current sample
    ''' row for device channels, or copyV for program channels.
    ''' </summary>
    Public Function getint() As Integer
        If decCh IsNot Nothing Then Return decode(decCh.getint)
        Dim dd As datac = If(dev Is Nothing, Nothing, dev.dat)
        If dd Is Nothing Then Return copyV
        If arrayC >= 0 Then
            If arrayC < dd.array.Count AndAlso dd.array(arrayC).data.Length > 0 Then Return dd.array(arrayC).data(0)
            Return copyV
        End If
        If type = datac.DataType.inden OrElse type = datac.DataType.qs Then
            Dim idx As Integer = dd.nowintidx + boffset
            If idx >= 0 AndAlso idx < dd.vals.Length Then Return dd.vals(idx)
        End If
        Return copyV
    End Function

    Public Function inbase(ByVal b As Boolean) As String
        Return inbase(getdbl, b)
    End Function

    ''' <summary>
    ''' Raw v as text in the channel's format: "$1F" hex, "%101" binary, the character for text
    ''' channels, signed with its sign, else the value in user units. b appends the unit.
    ''' </summary>
    Public Function inbase(ByVal v As Double, ByVal b As Boolean) As String
        Dim s As String
        Select Case base
            Case 16 : s = "$" & Convert.ToString(CInt(v), 16).ToUpper
            Case 2 : s = "%" & Convert.ToString(CInt(v), 2)
            Case -1 : s = If(v > 0 AndAlso v < 65536, ChrW(CInt(v)).ToString, "")
            Case -3 : s = div(v).ToString("+0.#####;-0.#####;0", CultureInfo.InvariantCulture)
            Case Else : s = div(v).ToString("G6", CultureInfo.InvariantCulture)
        End Select
        If b AndAlso unit > "" Then s &= " " & unit
        Return s
    End Function

    ''' <summary>Sets the channel from its definition text (see the class).</summary>
    Public Sub parse(ByVal s As String)
        Dim p() As String = s.Trim.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        If p.Length = 0 Then Return
        name = p(0)
        ' The editor and graph entries of a channel start out as its name.
        ecfgs = name
        gcfgs = name
        For i As Integer = 1 To p.Length - 1
            Dim kv() As String = p(i).Split(New Char() {"="c}, 2)
            If kv.Length = 1 Then
                boffset = vali(kv(0))
                Continue For
            End If
            Select Case kv(0).ToLower
                Case "type"
                    type = vali(kv(1))
                    isframe = type = datac.DataType.qs
                Case "unit" : unit = kv(1)
                Case "base" : base = vali(kv(1))
                Case "min" : minv = globals.val(kv(1))
                Case "max" : maxv = globals.val(kv(1))
                Case "f" : fstr = kv(1)
                Case "arr" : arrayC = vali(kv(1))
                Case "addr" : addr = vali(kv(1))
                Case "dec"
                    decodeS = kv(1)
                    Dim dp() As String = kv(1).Split(":"c)
                    If dp.Length = 3 AndAlso dev IsNot Nothing AndAlso dev.dat IsNot Nothing Then
                        decCh = dev.dat.lookup(dp(0), False)
                        decV1 = vali(dp(1))
                        decV2 = vali(dp(2))
                        type = datac.DataType.calc
                    End If
            End Select
        Next
    End Sub

    ''' <summary>The definition text parse reads back.</summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder(name)
        sb.Append(" " & boffset)
        If type <> datac.DataType.inden Then sb.Append(" type=" & type)
        If unit > "" Then sb.Append(" unit=" & unit)
        If base <> 10 Then sb.Append(" base=" & base)
        If Not Double.IsNaN(minv) Then sb.Append(" min=" & minv.ToString(CultureInfo.InvariantCulture))
        If Not Double.IsNaN(maxv) Then sb.Append(" max=" & maxv.ToString(CultureInfo.InvariantCulture))
        If fstr > "" Then sb.Append(" f=" & fstr)
        If arrayC <> -1 Then sb.Append(" arr=" & arrayC)
        If addr <> 0 Then sb.Append(" addr=" & addr)
        If decCh IsNot Nothing Then sb.Append(" dec=" & decodeS)
        Return sb.ToString
    End Function

    ''' <summary>Raw v in user units as text, with the unit.</summary>
    Public Function tostr(ByVal v As Double) As String
        Return inbase(v, True)
    End Function

    ''' <summary>
    ''' Index of the entry of map (ascending or descending) nearest to v, clamped to the ends;
    ''' map is any array of numbers (Double() or Integer()).
    ''' </summary>
    Public Shared Function lookup(ByVal map As Object, ByVal v As Object) As Integer
        Dim a As Array = TryCast(map, Array)
        If a Is Nothing OrElse a.Length = 0 Then Return -1
        Dim x As Double = Convert.ToDouble(v, CultureInfo.InvariantCulture)
        Dim best As Integer = 0
        Dim bestd As Double = Double.MaxValue
        For i As Integer = 0 To a.Length - 1
            Dim dd As Double = Math.Abs(Convert.ToDouble(a.GetValue(i)) - x)
            If dd < bestd Then best = i : bestd = dd
        Next
        Return best
    End Function
End Class

''' <summary>A channel as a graph shows it: counts per division, centre, statistics and samples.</summary>
Public Class graphCh
    Public ext As extch
    Public cntmid As Double
    Public cntPdiv As Double = 1
    Public avg As Double
    Public max As Double
    Public min As Double
    Public bits As bitsC
    Public forx() As Double = {}
End Class

''' <summary>
''' A line of the channel editor. Text: "channel;modes;labels;valuechannel;default" where modes
''' are separated by spaces; the parts after the channel may be left out. A default makes the
''' channel send it once (setVal 1).
''' </summary>
Public Class editCh
    Public ext As extch
    Public vch As extch
    Public labelstr As String = ""
    Public mode() As String = {}
    Public wcl As New List(Of wc)

    Public Sub parse(ByVal s As String)
        Dim p() As String = s.Split(";"c)
        Dim dat As datac = globals.d.dat
        ext = dat.lookup(p(0).Trim, True)
        mode = If(p.Length > 1, p(1).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries), New String() {})
        labelstr = If(p.Length > 2, p(2), "")
        vch = If(p.Length > 3 AndAlso p(3).Trim > "", dat.lookup(p(3).Trim, True), Nothing)
        If p.Length > 4 AndAlso p(4).Trim > "" Then
            ext.defaultValue = globals.val(p(4))
            ext.setVal = 1
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return String.Join(";", New String() {ext.name, String.Join(" ", mode), labelstr, If(vch Is Nothing, "", vch.name)})
    End Function
End Class

''' <summary>Bit fields of a channel (logic analyser): names, positions, masks and groups.</summary>
Public Class bitsC
    Public numbits As Integer
    Public numbitgroups As Integer
    Public bitName(31) As String
    Public bitMap(31) As Integer
    Public bitmask(31) As Integer
    Public bitgroup(31) As String
    Public bitgroupsep(31) As Integer
End Class

''' <summary>
''' Trigger settings of a graph. The level (value) is in device units of the source channel;
''' fromVar derives what the device gets: v1 level, v2 compare (0 rising, 1 falling), mask.
''' For the logic analyser mask holds the bits watched and v1 the level wanted on each.
''' </summary>
Public Class trigC
    Public isactive As Boolean
    Public ch As graphCh
    Public compare As Integer
    Public ext As Boolean
    Public horz As Integer = &H4000
    Public mask As Integer
    ''' <summary>0 off, 1 level trigger, 2 bit pattern (logic analyser).</summary>
    Public mode As Integer
    Public opMode As Integer
    ''' <summary>0 continuous, 1 normal, 2 single shot.</summary>
    Public runMode As Integer
    Public source As Integer
    Public statstr As String = ""
    Public v1 As Integer
    Public v2 As Integer
    Public value As Double

    ''' <summary>The settings as "mode,source,compare,value,runMode,opMode,horz,ext".</summary>
    Public Property cfgstr As String
        Get
            Return String.Join(",", New String() {mode.ToString, source.ToString, compare.ToString,
                value.ToString(CultureInfo.InvariantCulture), runMode.ToString, opMode.ToString,
                horz.ToString, If(ext, "1", "0")})
        End Get
        Set(ByVal s As String)
            Dim p() As String = If(s, "").Split(","c)
            If p.Length < 8 Then Return
            mode = vali(p(0)) : source = vali(p(1)) : compare = vali(p(2))
            value = globals.val(p(3)) : runMode = vali(p(4)) : opMode = vali(p(5))
            horz = vali(p(6)) : ext = p(7) = "1"
            fromVar(False)
        End Set
    End Property

    ''' <summary>A click sets the level to v and arms a level trigger.</summary>
    Public Sub doDSOClick(ByVal v As Double)
        value = v
        If mode = 0 Then mode = 1
        fromVar(True)
    End Sub

    Public Sub doDSODrag(ByVal dif As Double)
        value += dif
        fromVar(True)
    End Sub

    ''' <summary>A click on bit i cycles it: watched for 1, watched for 0, not watched.</summary>
    Public Sub doLSAClick(ByVal hovmode As Integer)
        Dim b As Integer = 1 << hovmode
        If (mask And b) = 0 Then
            mask = mask Or b : v1 = v1 Or b
        ElseIf (v1 And b) <> 0 Then
            v1 = v1 And Not b
        Else
            mask = mask And Not b
        End If
        mode = If(mask = 0, 0, 2)
        isactive = mask <> 0
        statstr = If(isactive, "pattern", "off")
        If globals.extd IsNot Nothing Then globals.extd.updateFrame()
    End Sub

    ''' <summary>Derives v1, v2, mask and the status text; b sends them to the device.</summary>
    Public Sub fromVar(ByVal b As Boolean)
        If mode <> 2 Then
            isactive = mode <> 0 AndAlso Not ext
            v1 = CInt(value)
            v2 = compare
            mask = If(isactive, 1 << (source And 31), 0)
        End If
        Select Case True
            Case ext : statstr = "external"
            Case Not isactive : statstr = "off"
            Case mode = 2 : statstr = "pattern"
            Case Else : statstr = String.Format("{0} {1}", If(compare = 0, "rising", "falling"), v1)
        End Select
        If b AndAlso globals.extd IsNot Nothing Then globals.extd.updateFrame()
    End Sub

    ''' <summary>Draws, at each bit row of the logic analyser, what the trigger wants of the bit.</summary>
    Public Sub legendLSA(ByVal g As Graphics, ByVal f As Font, ByVal r As Rectangle, ByVal selch As graphCh)
        If selch Is Nothing OrElse selch.bits Is Nothing Then Return
        Dim n As Integer = selch.bits.numbits
        Dim dy As Double = r.Height / (n * 2 + 1)
        For i As Integer = 0 To n - 1
            Dim bm As Integer = 1 << i
            Dim s As String = If((mask And bm) = 0, "x", If((v1 And bm) <> 0, "1", "0"))
            g.DrawString(s, f, Brushes.White, r.X + 4, CSng(r.Y + dy + i * 2 * dy))
        Next
    End Sub
End Class

''' <summary>
''' The configuration of a device (d.cfg): named entries, each a list of items; an item
''' "key=value" is also reached through getEntry's dictionary. Text form, one item a line:
''' "name:item" ("'" before it is allowed, so the cfg can sit in program comments); the names
''' title, varlen, varptr, framesamples and wirepacketlen set those fields, "ch" items define
''' channels (extch text) and lines without a colon are channel definitions too.
''' </summary>
Public Class cfgC
    Public cfgstr() As String = {}
    Public framesamples As Integer
    Public functprofile(255) As Integer
    Public title As String = ""
    Public varlen As Integer
    Public varptr As Integer
    Public wirePacketLen As Integer
    Private entries As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    Private order As New List(Of String)
    ''' <summary>Dictionaries handed out by getEntry; changes to them are read back (sync).</summary>
    Private views As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Default Public Property Item(ByVal key As String) As String
        Get
            Return cfgstring(key)
        End Get
        Set(ByVal value As String)
            set_cfglist(key, New List(Of String)(New String() {value}))
        End Set
    End Property

    ''' <summary>Writes a handed-out dictionary back into its entry's key=value items.</summary>
    Private Sub sync(ByVal name As String)
        Dim v As Dictionary(Of String, String) = Nothing
        If Not views.TryGetValue(name, v) Then Return
        Dim l As New List(Of String)
        For Each it As String In get_list(name)
            If it.IndexOf("="c) < 0 Then l.Add(it)
        Next
        For Each kv As KeyValuePair(Of String, String) In v
            l.Add(kv.Key & "=" & kv.Value)
        Next
        put(name, l)
    End Sub

    Private Function get_list(ByVal name As String) As List(Of String)
        Dim l As List(Of String) = Nothing
        If entries.TryGetValue(name, l) Then Return l
        Return New List(Of String)
    End Function

    Private Sub put(ByVal name As String, ByVal l As List(Of String))
        If Not entries.ContainsKey(name) Then order.Add(name)
        entries(name) = l
    End Sub

    Public Function cfgstring(ByVal name As String) As String
        Return get_cfgstring(name)
    End Function

    Public Sub clear(ByVal x As Object)
        entries.Clear()
        order.Clear()
        views.Clear()
        cfgstr = New String() {}
        title = ""
    End Sub

    ''' <summary>The entry's key=value items as a dictionary, kept: changes to it are saved.</summary>
    Public Function getEntry(ByVal name As String) As Dictionary(Of String, String)
        Dim v As Dictionary(Of String, String) = Nothing
        If views.TryGetValue(name, v) Then Return v
        v = New Dictionary(Of String, String)
        For Each it As String In get_list(name)
            Dim value As String = Nothing
            Dim key As String = parsenamevalue(it, value)
            If it.IndexOf("="c) >= 0 Then v(key) = value
        Next
        If Not entries.ContainsKey(name) Then put(name, New List(Of String))
        views(name) = v
        Return v
    End Function

    Public Function get_cfglist(ByVal name As String) As List(Of String)
        sync(name)
        Return New List(Of String)(get_list(name))
    End Function

    Public Sub set_cfglist(ByVal name As String, ByVal l As List(Of String))
        views.Remove(name)
        put(name, New List(Of String)(l))
    End Sub

    ''' <summary>The entry's items joined by commas (as the device sends them).</summary>
    Public Function get_cfgstring(ByVal name As String) As String
        Return joinc(get_cfglist(name), ",")
    End Function

    ''' <summary>
    ''' The whole cfg of device d as text, after the widget tree w has stored its settings and
    ''' the view tab as the start view. fmt formats each item ({0} name, {1} item, {2} line end);
    ''' a fmt without "{" gives the lines as program comments ("'name:item").
    ''' </summary>
    Public Function getcfgtext(ByVal d As compilerC, ByVal tab As String, ByVal w As wc, ByVal fmt As String) As String
        If w IsNot Nothing AndAlso (globals.extd Is Nothing OrElse Not globals.extd.ignorecfg) Then w._tocfg("")
        If tab > "" Then Item("v.begin#") = tab.ToLower
        If fmt Is Nothing OrElse fmt.IndexOf("{"c) < 0 Then fmt = "'{0}:{1}{2}"
        Dim sb As New StringBuilder
        Dim add = Sub(n As String, v As String) sb.AppendFormat(CultureInfo.InvariantCulture, fmt, n, v, vbCrLF)
        If title > "" Then add("title", title)
        If varlen <> 0 Then add("varlen", varlen.ToString)
        If varptr <> 0 Then add("varptr", varptr.ToString)
        If framesamples <> 0 Then add("framesamples", framesamples.ToString)
        If wirePacketLen <> 0 Then add("wirepacketlen", wirePacketLen.ToString)
        If d IsNot Nothing AndAlso d.dat IsNot Nothing Then
            For Each c As extch In d.dat.ch
                add("ch", c.ToString)
            Next
        End If
        For Each n As String In order.ToArray
            For Each it As String In get_cfglist(n)
                add(n, it)
            Next
        Next
        Return sb.ToString
    End Function

    Public Function hasEntry(ByVal name As String) As Boolean
        Return entries.ContainsKey(name)
    End Function

    ''' <summary>
    ''' "name(k=v,plain,...)" gives name and a dictionary of the k=v parts; the other parts,
    ''' joined by commas, are under "". Without parentheses name is "" and s is the detail.
    ''' </summary>
    Public Function parsenamedetail(ByVal s As String, ByRef name As String) As Dictionary(Of String, String)
        Dim r As New Dictionary(Of String, String)
        Dim inner As String = s.Trim
        name = ""
        Dim o As Integer = inner.IndexOf("("c)
        If o >= 0 AndAlso inner.EndsWith(")") Then
            name = inner.Substring(0, o).Trim
            inner = inner.Substring(o + 1, inner.Length - o - 2)
        End If
        Dim plain As New List(Of String)
        For Each part As String In splitparens(inner)
            Dim v As String = Nothing
            Dim k As String = parsenamevalue(part, v)
            If part.IndexOf("="c) >= 0 AndAlso part.IndexOf("="c) < If(part.IndexOf("("c) < 0, part.Length, part.IndexOf("("c)) Then
                r(k) = v
            Else
                plain.Add(part)
            End If
        Next
        r("") = String.Join(",", plain)
        Return r
    End Function

    ''' <summary>"name=value" gives name and value; without "=" the whole text and "".</summary>
    Public Function parsenamevalue(ByVal s As String, ByRef value As String) As String
        Dim i As Integer = s.IndexOf("="c)
        If i < 0 Then
            value = ""
            Return s.Trim
        End If
        value = s.Substring(i + 1).Trim
        Return s.Substring(0, i).Trim
    End Function

    ''' <summary>
    ''' Reads cfg lines (the text form above) into this cfg for device d: the entries named
    ''' replace those of the same name, and channel definitions replace d's channels (boffset
    ''' defaults to the channel's position).
    ''' </summary>
    Public Sub process(ByVal d As compilerC, ByVal lines As String())
        If lines Is Nothing Then Return
        cfgstr = lines
        Dim newch As List(Of extch) = Nothing
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each raw As String In lines
            If raw Is Nothing Then Continue For
            Dim line As String = raw.Trim.TrimStart("'"c).Trim
            If line = "" Then Continue For
            Dim c As Integer = line.IndexOf(":"c)
            Dim name As String = If(c < 0, "ch", line.Substring(0, c).Trim)
            Dim value As String = If(c < 0, line, line.Substring(c + 1).Trim)
            Select Case name.ToLower
                Case "title" : title = value
                Case "varlen" : varlen = vali(value)
                Case "varptr" : varptr = vali(value)
                Case "framesamples" : framesamples = vali(value)
                Case "wirepacketlen" : wirePacketLen = vali(value)
                Case "ch"
                    If d Is Nothing OrElse d.dat Is Nothing Then Continue For
                    If newch Is Nothing Then newch = New List(Of extch)
                    Dim x As New extch(d)
                    x.boffset = newch.Count
                    x.parse(value)
                    newch.Add(x)
                Case Else
                    ' Items of a name read before are replaced, so reading a cfg again gives it once.
                    If seen.Add(name) Then remove(name)
                    Dim l As List(Of String) = get_list(name)
                    l.Add(value)
                    put(name, l)
            End Select
        Next
        If newch IsNot Nothing Then
            d.dat.ch.Clear()
            d.dat.ch.AddRange(newch)
            d.dat.numCh = newch.Count
            ' Decoded channels name channels that may come after them; one decoding scope frame data
            ' is frame data too.
            For Each x As extch In newch
                Dim dp() As String = x.decodeS.Split(":"c)
                If dp.Length = 3 Then
                    x.decCh = d.dat.lookup(dp(0), False)
                    x.decV1 = vali(dp(1)) : x.decV2 = vali(dp(2))
                    x.type = datac.DataType.calc
                    x.isframe = x.decCh IsNot Nothing AndAlso x.decCh.isframe
                End If
            Next
        End If
        ' A scope card's cfg (mode 1) carries its EEPROM: the card's name and calibration.
        If globals.extd IsNot Nothing AndAlso globals.extd.mode = 1 AndAlso hasEntry("eeprom") Then globals.extd.doeeprom(get_cfglist("eeprom")(0))
    End Sub

    Public Sub remove(ByVal name As String)
        entries.Remove(name)
        order.Remove(name)
        views.Remove(name)
    End Sub

    Public Sub setEntry(ByVal name As String, ByVal e As Dictionary(Of String, String))
        views(name) = e
        If Not entries.ContainsKey(name) Then put(name, New List(Of String))
        sync(name)
    End Sub

    Public Sub setEntryItem(ByVal name As String, ByVal key As String, ByVal value As String)
        getEntry(name)(key) = value
    End Sub

    ''' <summary>Splits at commas and blanks outside parentheses: "a(x,y) b,c" gives a(x,y), b, c.</summary>
    Public Function splitparens(ByVal s As String) As String()
        Dim r As New List(Of String)
        If s Is Nothing Then Return r.ToArray
        Dim depth As Integer = 0
        Dim cur As New StringBuilder
        For Each c As Char In s
            Select Case c
                Case "("c : depth += 1 : cur.Append(c)
                Case ")"c : depth -= 1 : cur.Append(c)
                Case ","c, " "c, ControlChars.Tab
                    If depth > 0 Then
                        cur.Append(c)
                    ElseIf cur.Length > 0 Then
                        r.Add(cur.ToString) : cur.Length = 0
                    End If
                Case Else : cur.Append(c)
            End Select
        Next
        If cur.Length > 0 Then r.Add(cur.ToString)
        Return r.ToArray
    End Function

    ''' <summary>"(a)(b c)" gives a and b c (the form ExtData.list2str writes); other text as splitparens.</summary>
    Public Function unparens(ByVal s As String) As String()
        If s Is Nothing Then Return New String() {}
        s = s.Trim
        If Not s.StartsWith("(") Then Return splitparens(s)
        Dim r As New List(Of String)
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(s, "\(([^()]*)\)")
            r.Add(m.Groups(1).Value)
        Next
        Return r.ToArray
    End Function
End Class

''' <summary>What the last compile/load produced: error texts per stage and a log.</summary>
Public Class LoadResult
    Public Compile As New compilerC.CompileErr
    Public Exception As Exception
    Public auto As Boolean
    Public build As String = ""
    Public cfgb As Integer
    Public config As String = ""
    Public connectid As Integer = -1
    Public dbgfile As String = ""
    Public found As Boolean
    Public load As String = ""
    Public logstr As String = ""
    Public noswitchview As Boolean
    Public overview As String = ""
    Private log As New StringBuilder

    Public Function getlog() As String
        Return log.ToString
    End Function

    ''' <summary>Clears the results of the last run (auto, the test-run flag, stays).</summary>
    Public Sub init()
        Compile = New compilerC.CompileErr
        Exception = Nothing
        build = "" : config = "" : load = "" : logstr = "" : overview = "" : dbgfile = ""
        cfgb = 0
        connectid = -1
        found = False
        noswitchview = False
        log.Length = 0
    End Sub

    Public Sub logm(ByVal s As String)
        log.AppendLine(s)
        Tracer(s, 0)
    End Sub
End Class

''' <summary>An element of a widget layout document.</summary>
Public Class xmlelement2
    Inherits XmlElement

    Public Sub New(ByVal prefix As String, ByVal localName As String, ByVal nsURI As String, ByVal doc As XmlDocument)
        MyBase.New(prefix, localName, nsURI, doc)
    End Sub
End Class

''' <summary>A widget layout document; its elements are xmlelement2.</summary>
Public Class xmldocument2
    Inherits XmlDocument

    Public Overrides Function CreateElement(ByVal prefix As String, ByVal localName As String, ByVal namespaceURI As String) As XmlElement
        Return New xmlelement2(prefix, localName, namespaceURI, Me)
    End Function

    Public Sub Loadfile(ByVal f As String)
        Load(f)
    End Sub

    Public Sub Loadstream(ByVal s As StreamReader)
        Load(s)
    End Sub
End Class
