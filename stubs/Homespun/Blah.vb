' Stands in for the Homespun Spin compiler (an outside .NET assembly that cannot be had here), which
' PropellerC.compile runs in-process as Homespun.Blah.comp. It is a plain stand-in, not a Spin
' compiler: it reads a Spin source and the objects its OBJ blocks name, and lays out a Propeller
' image from them (the 16-byte header with clock settings and checksum, each object's method and
' object tables, its DAT data and its VAR space), in which every method body is a bare RETURN. A
' source it can't take (a syntax it does not know, PASM instructions in DAT, a missing object or
' PUB method, an undefined constant) gives the error text instead. It also takes the debugger's
' debug-support copy of a source (vplib debuglogic.instrument), whose added lines are its own.
' Arguments: source [-l kind] binary [-L libdir]... The image goes to binary and, with -l, the
' listing to binary & ".dat". The result is String.Empty on success, else
' "file(line:column:length) : error : message" followed by the source line.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Blah

    Private Class SpinError
        Inherits Exception
        Public file As String
        Public line, col, len As Integer
        Public src As String
        Public Sub New(ByVal f As SrcFile, ByVal ln As Integer, ByVal c As Integer, ByVal l As Integer, ByVal msg As String)
            MyBase.New(msg)
            file = Path.GetFileName(f.path)
            line = ln + 1
            col = c + 1
            len = l
            If ln < f.lines.Length Then src = f.lines(ln)
        End Sub
    End Class

    ''' <summary>A source with its comments blanked out, so columns stay where they were.</summary>
    Private Class SrcFile
        Public path As String
        Public lines() As String
        Public code() As String
    End Class

    Private Class Method
        Public name As String
        Public pub As Boolean
        Public locals As Integer
    End Class

    Private Class SpinObj
        Public src As SrcFile
        Public cons As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
        Public methods As New List(Of Method)
        Public children As New List(Of SpinObj)
        Public childNames As New List(Of String)
        Public varBytes As Integer
        Public dat As New List(Of Byte)
        Public own() As Byte
        Public codeStart As Integer
        Public offset As Integer
        Public varTotal As Integer
    End Class

    Private Shared clockNames As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase) From {
        {"RCFAST", &H1}, {"RCSLOW", &H2}, {"XINPUT", &H4}, {"XTAL1", &H8}, {"XTAL2", &H10}, {"XTAL3", &H20},
        {"PLL1X", &H40}, {"PLL2X", &H80}, {"PLL4X", &H100}, {"PLL8X", &H200}, {"PLL16X", &H400}}

    Public Shared Function comp(ByVal args() As String) As String
        Dim dirs As New List(Of String)
        Dim outf As String = Nothing
        Dim listing As Boolean
        Dim i As Integer = 1
        Do While i < args.Length
            Select Case args(i).Trim
                Case "-L"
                    dirs.Add(args(i + 1))
                    i += 1
                Case "-l"
                    listing = True
                    i += 1
                Case Else
                    outf = args(i)
            End Select
            i += 1
        Loop
        Dim fn As String = args(0)
        If outf Is Nothing Then outf = Path.ChangeExtension(fn, ".binary")
        If Not File.Exists(fn) Then Return "Cannot find source file " & fn
        Try
            Dim done As New Dictionary(Of String, SpinObj)(StringComparer.OrdinalIgnoreCase)
            Dim top As SpinObj = parse(fn, dirs, done)
            Dim order As New List(Of SpinObj)
            place(top, order)
            Dim img As New List(Of Byte)(New Byte(15) {})
            For Each o As SpinObj In order
                o.offset = img.Count
                img.AddRange(o.own)
            Next
            For Each o As SpinObj In order
                For k As Integer = 0 To o.children.Count - 1
                    Dim e As Integer = 4 + o.methods.Count * 4 + k * 4
                    setw(img, o.offset + e, o.children(k).offset - o.offset)
                Next
            Next
            Dim clkmode, clkfreq As Long
            clock(top, clkmode, clkfreq)
            Dim vbase As Integer = img.Count
            Dim dbase As Integer = vbase + top.varTotal + 8
            setl(img, 0, clkfreq)
            img(4) = CByte(clkmode)
            setw(img, 6, 16)
            setw(img, 8, vbase)
            setw(img, 10, dbase)
            setw(img, 12, 16 + top.codeStart)
            setw(img, 14, dbase + top.methods(0).locals)
            ' With the two stack-frame longs &HFFF9FFFF the RAM image sums to zero.
            Dim sum As Integer = &HEC
            For Each b As Byte In img
                sum += b
            Next
            img(5) = CByte((256 - (sum And 255)) And 255)
            File.WriteAllBytes(outf, img.ToArray)
            If listing Then
                Dim l As New List(Of String)
                l.Add("Spin listing of " & Path.GetFileName(fn))
                l.Add(String.Format("clock {0} Hz mode {1:x2}, {2} bytes", clkfreq, clkmode, img.Count))
                l.Add(String.Empty)
                l.Add(addrline("Data start", 16 + 4 + top.methods.Count * 4 + top.children.Count * 4))
                l.Add(addrline("Code start", 16 + top.codeStart))
                l.Add(addrline("Code end", vbase))
                For Each o As SpinObj In order
                    For k As Integer = 0 To o.children.Count - 1
                        l.Add(String.Format("<{0} '{1}'>", Path.GetFileName(o.src.path), o.childNames(k)))
                        l.Add("  " & Path.GetFileName(o.children(k).src.path))
                        l.Add(String.Empty)
                    Next
                Next
                l.Add("End of listing")
                File.WriteAllLines(outf & ".dat", l.ToArray)
            End If
            Return String.Empty
        Catch ex As SpinError
            Return String.Format("{0}({1}:{2}:{3}) : error : {4}", ex.file, ex.line, ex.col, ex.len, ex.Message) & vbCrLf & ex.src
        End Try
    End Function

    Private Shared Function addrline(ByVal label As String, ByVal a As Integer) As String
        ' The address is written in decimal, then as its low byte and <high byte> in hex.
        Return String.Format("{0,-12}{1,8} at {2:x2} <{3:x2}>", label, a, a And 255, a >> 8)
    End Function

    Private Shared Sub place(ByVal o As SpinObj, ByVal order As List(Of SpinObj))
        If order.Contains(o) Then Return
        order.Add(o)
        For Each c As SpinObj In o.children
            place(c, order)
        Next
    End Sub

    Private Shared Sub clock(ByVal top As SpinObj, ByRef mode As Long, ByRef freq As Long)
        Dim m As Long = If(top.cons.ContainsKey("_clkmode"), top.cons("_clkmode"), 1)
        freq = 12000000
        mode = 0
        If m = 2 Then
            freq = 20000
            mode = 1
        ElseIf m > 2 Then
            ' Oscillator bits XINPUT/XTAL1..3, then PLLnX sets PLLENA and CLKSEL 3..7.
            Dim osc As Integer = If((m And &H8) <> 0, 1, If((m And &H10) <> 0, 2, If((m And &H20) <> 0, 3, 0)))
            mode = &H20 Or (osc << 3) Or 2
            Dim mult As Integer = 1
            For p As Integer = 0 To 4
                If (m And (&H40L << p)) <> 0 Then
                    mode = &H60 Or (osc << 3) Or (3 + p)
                    mult = 1 << p
                End If
            Next
            If top.cons.ContainsKey("_clkfreq") Then
                freq = top.cons("_clkfreq")
            ElseIf top.cons.ContainsKey("_xinfreq") Then
                freq = top.cons("_xinfreq") * mult
            Else
                Throw New SpinError(top.src, 0, 0, 0, "_CLKFREQ or _XINFREQ must be specified")
            End If
        End If
    End Sub

    Private Shared Sub setw(ByVal b As List(Of Byte), ByVal at As Integer, ByVal v As Integer)
        b(at) = CByte(v And 255)
        b(at + 1) = CByte((v >> 8) And 255)
    End Sub

    Private Shared Sub setl(ByVal b As List(Of Byte), ByVal at As Integer, ByVal v As Long)
        For k As Integer = 0 To 3
            b(at + k) = CByte((v >> (8 * k)) And 255)
        Next
    End Sub

    Private Shared Function readsrc(ByVal fn As String) As SrcFile
        Dim s As New SrcFile With {.path = fn}
        s.lines = File.ReadAllText(fn).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
        ReDim s.code(s.lines.Length - 1)
        Dim depth As Integer
        For ln As Integer = 0 To s.lines.Length - 1
            ' The debugger's debug-support copy opens a method's debug code with a second header
            ' "PUB name(){" under the method's own; as every method body here, it is passed over.
            If depth = 0 AndAlso Regex.IsMatch(s.lines(ln), "^PUB \w+\(\)\{$") Then s.code(ln) = String.Empty : Continue For
            Dim c() As Char = s.lines(ln).Replace(vbTab, " ").ToCharArray
            Dim instr As Boolean
            Dim strcol As Integer
            For k As Integer = 0 To c.Length - 1
                If depth > 0 Then
                    If c(k) = "{"c Then depth += 1
                    If c(k) = "}"c Then depth -= 1
                    c(k) = " "c
                ElseIf instr Then
                    If c(k) = """"c Then instr = False
                ElseIf c(k) = """"c Then
                    instr = True
                    strcol = k
                ElseIf c(k) = "'"c Then
                    For r As Integer = k To c.Length - 1
                        c(r) = " "c
                    Next
                    Exit For
                ElseIf c(k) = "{"c Then
                    depth = 1
                    c(k) = " "c
                End If
            Next
            s.code(ln) = New String(c).TrimEnd
            If instr Then Throw New SpinError(s, ln, strcol, 1, "Expected terminating quote")
        Next
        If depth > 0 Then Throw New SpinError(s, s.lines.Length - 1, 0, 0, "Unterminated comment")
        Return s
    End Function

    Private Shared Function findobj(ByVal name As String, ByVal here As String, ByVal dirs As List(Of String)) As String
        If Path.GetExtension(name) = String.Empty Then name &= ".spin"
        Dim l As New List(Of String)
        l.Add(Path.GetDirectoryName(Path.GetFullPath(here)))
        l.AddRange(dirs)
        l.Add(Directory.GetCurrentDirectory)
        For Each d As String In l
            Dim p As String = Path.Combine(d, name)
            If File.Exists(p) Then Return Path.GetFullPath(p)
        Next
        Return Nothing
    End Function

    ''' <summary>Reads one object (and, once each, the objects it names) and lays out its bytes.</summary>
    Private Shared Function parse(ByVal fn As String, ByVal dirs As List(Of String), ByVal done As Dictionary(Of String, SpinObj)) As SpinObj
        Dim o As New SpinObj
        o.src = readsrc(fn)
        done(Path.GetFullPath(fn)) = o
        ' Each line goes to the block its keyword opened; lines before any keyword are CON.
        Dim blocks As New List(Of KeyValuePair(Of String, Integer))
        Dim kind As String = "CON", before As String = Nothing
        Dim startcol(o.src.code.Length - 1) As Integer
        For ln As Integer = 0 To o.src.code.Length - 1
            Dim m As Match = Regex.Match(o.src.code(ln), "^(CON|VAR|OBJ|PUB|PRI|DAT)\b", RegexOptions.IgnoreCase)
            If m.Success Then
                ' The debugger's copy puts a one-line OBJ header inside another block; what follows it
                ' and is no object declaration stays in that block.
                before = If(m.Value.ToUpper = "OBJ" AndAlso o.src.code(ln).Trim.Length > 3, kind, Nothing)
                kind = m.Value.ToUpper
                startcol(ln) = 3
                blocks.Add(New KeyValuePair(Of String, Integer)(kind & "!", ln))
            ElseIf before IsNot Nothing AndAlso Not Regex.IsMatch(o.src.code(ln), "^\s*(\w+\s*(\[.+\])?\s*:.*)?$") Then
                kind = before
                before = Nothing
            End If
            blocks.Add(New KeyValuePair(Of String, Integer)(kind, ln))
        Next
        Dim pc As Integer = 0
        For Each pass As String In {"OBJ", "CON", "VAR", "PUB", "PRI", "DAT"}
            For Each b As KeyValuePair(Of String, Integer) In blocks
                Dim ln As Integer = b.Value
                Dim t As String = o.src.code(ln).Substring(Math.Min(startcol(ln), o.src.code(ln).Length))
                If b.Key = pass & "!" AndAlso (pass = "PUB" OrElse pass = "PRI") Then
                    methodline(o, ln, t, pass = "PUB")
                ElseIf b.Key = pass AndAlso t.Trim <> String.Empty Then
                    ' The debugger's copy also puts its bare symbols (float, _entry_main_) in these blocks.
                    If (pass = "VAR" OrElse pass = "OBJ") AndAlso Regex.IsMatch(t, "^\s*\w+\s*$") Then Continue For
                    Select Case pass
                        Case "OBJ" : objline(o, ln, t, dirs, done)
                        Case "CON" : conline(o, ln, t, pc)
                        Case "VAR" : varline(o, ln, t)
                        Case "DAT" : datline(o, ln, t)
                    End Select
                End If
            Next
        Next
        If o.methods.Count = 0 Then Throw New SpinError(o.src, 0, 0, 0, "No PUB routines found")
        ' Header long, one long per method and per object, DAT, then each method's RETURN (&H32).
        Dim b2 As New List(Of Byte)(New Byte(4 + o.methods.Count * 4 + o.children.Count * 4 - 1) {})
        b2.AddRange(o.dat)
        While b2.Count Mod 4 <> 0
            b2.Add(0)
        End While
        o.codeStart = b2.Count
        Dim lb As Integer = 0
        For Each me2 As Method In o.methods
            setw(b2, 4 + lb * 4, b2.Count)
            setw(b2, 6 + lb * 4, me2.locals)
            b2.Add(&H32)
            lb += 1
        Next
        While b2.Count Mod 4 <> 0
            b2.Add(0)
        End While
        setw(b2, 0, b2.Count)
        b2(2) = CByte(o.methods.Count + 1)
        b2(3) = CByte(o.children.Count)
        o.varTotal = (o.varBytes + 3) And Not 3
        For k As Integer = 0 To o.children.Count - 1
            setw(b2, 6 + o.methods.Count * 4 + k * 4, o.varTotal)
            o.varTotal += o.children(k).varTotal
        Next
        o.own = b2.ToArray
        Return o
    End Function

    Private Shared Sub objline(ByVal o As SpinObj, ByVal ln As Integer, ByVal t As String, ByVal dirs As List(Of String), ByVal done As Dictionary(Of String, SpinObj))
        Dim m As Match = Regex.Match(t, "^\s*(\w+)\s*(\[(.+)\])?\s*:\s*""([^""]+)""\s*$")
        If Not m.Success Then Throw New SpinError(o.src, ln, 0, t.Length, "Expected object declaration")
        Dim p As String = findobj(m.Groups(4).Value, o.src.path, dirs)
        Dim col As Integer = o.src.code(ln).IndexOf(""""c)
        If p Is Nothing Then Throw New SpinError(o.src, ln, col, m.Groups(4).Length + 2, "Cannot find object file " & m.Groups(4).Value)
        Dim c As SpinObj = Nothing
        If Not done.TryGetValue(p, c) Then
            c = parse(p, dirs, done)
        ElseIf c.own Is Nothing Then
            Throw New SpinError(o.src, ln, col, m.Groups(4).Length + 2, "Circular object reference")
        End If
        Dim n As Integer = If(m.Groups(3).Success, CInt(eval(o, ln, m.Groups(3).Value)), 1)
        For k As Integer = 1 To n
            o.children.Add(c)
            o.childNames.Add(m.Groups(1).Value)
        Next
    End Sub

    Private Shared Sub conline(ByVal o As SpinObj, ByVal ln As Integer, ByVal t As String, ByRef pc As Integer)
        For Each item As String In t.Split(","c)
            Dim s As String = item.Trim
            If s = String.Empty Then Continue For
            Dim m As Match = Regex.Match(s, "^(\w+)\s*=\s*(.+)$")
            If m.Success Then
                o.cons(m.Groups(1).Value) = eval(o, ln, m.Groups(2).Value)
            ElseIf s.StartsWith("#") Then
                pc = CInt(eval(o, ln, s.Substring(1)))
            ElseIf Regex.IsMatch(s, "^[A-Za-z_]\w*$") Then
                o.cons(s) = pc
                pc += 1
            Else
                Throw New SpinError(o.src, ln, Math.Max(0, o.src.code(ln).IndexOf(s)), s.Length, "Expected a constant declaration")
            End If
        Next
    End Sub

    Private Shared Sub varline(ByVal o As SpinObj, ByVal ln As Integer, ByVal t As String)
        Dim m As Match = Regex.Match(t, "^\s*(byte|word|long)\s+(.+)$", RegexOptions.IgnoreCase)
        ' The debugger's own variables come name first ("ver byte", "ddg byte ""text"""): one byte a character.
        Dim dm As Match = Regex.Match(t, "^\s*\w+\s+byte\s*(""(.*)"")?\s*$", RegexOptions.IgnoreCase)
        If dm.Success Then o.varBytes += Math.Max(1, dm.Groups(2).Length) : Return
        If Not m.Success Then Throw New SpinError(o.src, ln, 0, t.Length, "Expected BYTE, WORD or LONG")
        Dim sz As Integer = If(m.Groups(1).Value.ToLower = "byte", 1, If(m.Groups(1).Value.ToLower = "word", 2, 4))
        For Each v As String In m.Groups(2).Value.Split(","c)
            Dim a As Match = Regex.Match(v, "^\s*(\w+)\s*(\[(.+)\])?\s*$")
            If Not a.Success Then Throw New SpinError(o.src, ln, 0, t.Length, "Expected a variable name")
            o.varBytes += sz * If(a.Groups(3).Success, CInt(eval(o, ln, a.Groups(3).Value)), 1)
        Next
    End Sub

    Private Shared Sub methodline(ByVal o As SpinObj, ByVal ln As Integer, ByVal t As String, ByVal pub As Boolean)
        Dim m As Match = Regex.Match(t, "^\s*(\w+)\s*(\(([^)]*)\))?\s*(:\s*\w+)?\s*(\|(.*))?$")
        If Not m.Success Then Throw New SpinError(o.src, ln, 0, o.src.code(ln).Length, "Expected a method declaration")
        Dim name As String = m.Groups(1).Value
        For Each x As Method In o.methods
            If String.Equals(x.name, name, StringComparison.OrdinalIgnoreCase) Then Throw New SpinError(o.src, ln, 4, name.Length, "Symbol " & name & " already defined")
        Next
        ' Result, parameters and locals are longs in the method's stack frame.
        Dim n As Integer = 4
        If m.Groups(3).Value.Trim <> String.Empty Then n += 4 * m.Groups(3).Value.Split(","c).Length
        If m.Groups(6).Success Then
            For Each v As String In m.Groups(6).Value.Split(","c)
                Dim a As Match = Regex.Match(v, "^\s*(\w+)\s*(\[(.+)\])?\s*$")
                If Not a.Success Then Throw New SpinError(o.src, ln, 0, o.src.code(ln).Length, "Expected a local variable")
                n += 4 * If(a.Groups(3).Success, CInt(eval(o, ln, a.Groups(3).Value)), 1)
            Next
        End If
        o.methods.Add(New Method With {.name = name, .pub = pub, .locals = n})
    End Sub

    Private Shared Sub datline(ByVal o As SpinObj, ByVal ln As Integer, ByVal t As String)
        ' A label starts in the first column; what follows is a data directive or ORG/RES/FIT.
        Dim s As String = t
        If o.src.code(ln).Length > 0 AndAlso Not Char.IsWhiteSpace(o.src.code(ln)(0)) AndAlso t.Length = o.src.code(ln).Length Then
            Dim lm As Match = Regex.Match(s, "^:?\w+")
            s = s.Substring(lm.Length)
        End If
        s = s.Trim
        If s = String.Empty Then Return
        Dim m As Match = Regex.Match(s, "^(\w+)\b\s*(.*)$")
        Select Case m.Groups(1).Value.ToLower
            Case "byte", "word", "long"
                Dim sz As Integer = If(m.Groups(1).Value.ToLower = "byte", 1, If(m.Groups(1).Value.ToLower = "word", 2, 4))
                While o.dat.Count Mod sz <> 0
                    o.dat.Add(0)
                End While
                For Each v As String In splitvalues(m.Groups(2).Value)
                    Dim x As String = v.Trim
                    ' A label with no data ("ver byte") only names its place.
                    If x = String.Empty Then Continue For
                    If x.StartsWith("""") Then
                        For Each ch As Char In x.Trim(""""c)
                            putval(o.dat, AscW(ch), sz)
                        Next
                        Continue For
                    End If
                    Dim cnt As Integer = 1
                    Dim r As Match = Regex.Match(x, "^(.+)\[(.+)\]$")
                    If r.Success Then
                        x = r.Groups(1).Value
                        cnt = CInt(eval(o, ln, r.Groups(2).Value))
                    End If
                    Dim val As Long = eval(o, ln, x)
                    For k As Integer = 1 To cnt
                        putval(o.dat, val, sz)
                    Next
                Next
            Case "org", "res", "fit"
            Case Else
                Throw New SpinError(o.src, ln, Math.Max(0, o.src.code(ln).IndexOf(m.Groups(1).Value)), m.Groups(1).Length, "PASM instructions are not assembled here: " & m.Groups(1).Value)
        End Select
    End Sub

    Private Shared Function splitvalues(ByVal s As String) As List(Of String)
        Dim l As New List(Of String)
        Dim cur As New System.Text.StringBuilder
        Dim instr As Boolean
        For Each ch As Char In s
            If ch = """"c Then instr = Not instr
            If ch = ","c AndAlso Not instr Then
                l.Add(cur.ToString)
                cur.Clear()
            Else
                cur.Append(ch)
            End If
        Next
        l.Add(cur.ToString)
        Return l
    End Function

    Private Shared Sub putval(ByVal b As List(Of Byte), ByVal v As Long, ByVal sz As Integer)
        For k As Integer = 0 To sz - 1
            b.Add(CByte((v >> (8 * k)) And 255))
        Next
    End Sub

    ''' <summary>Constant expressions: numbers, constants, obj#CONST, + - * / | &amp; &lt;&lt; &gt;&gt; and brackets.</summary>
    Private Shared Function eval(ByVal o As SpinObj, ByVal ln As Integer, ByVal s As String) As Long
        Dim toks As New List(Of String)
        For Each m As Match In Regex.Matches(s, "\s*(\$[0-9a-fA-F_]+|%%[0-3_]+|%[01_]+|[0-9][0-9_]*|[A-Za-z_]\w*(#\w+)?|<<|>>|\S)")
            toks.Add(m.Groups(1).Value)
        Next
        Dim p As Integer = 0
        Dim v As Long = expr(o, ln, s, toks, p)
        If p < toks.Count Then Throw New SpinError(o.src, ln, Math.Max(0, o.src.code(ln).IndexOf(s.Trim)), s.Trim.Length, "Expected a constant expression")
        Return v
    End Function

    Private Shared Function expr(ByVal o As SpinObj, ByVal ln As Integer, ByVal s As String, ByVal t As List(Of String), ByRef p As Integer) As Long
        Dim v As Long = term(o, ln, s, t, p)
        Do While p < t.Count AndAlso (t(p) = "+" OrElse t(p) = "-" OrElse t(p) = "|")
            Dim op As String = t(p)
            p += 1
            Dim r As Long = term(o, ln, s, t, p)
            v = If(op = "+", v + r, If(op = "-", v - r, v Or r))
        Loop
        Return v
    End Function

    Private Shared Function term(ByVal o As SpinObj, ByVal ln As Integer, ByVal s As String, ByVal t As List(Of String), ByRef p As Integer) As Long
        Dim v As Long = unary(o, ln, s, t, p)
        Do While p < t.Count AndAlso (t(p) = "*" OrElse t(p) = "/" OrElse t(p) = "&" OrElse t(p) = "<<" OrElse t(p) = ">>")
            Dim op As String = t(p)
            p += 1
            Dim r As Long = unary(o, ln, s, t, p)
            Select Case op
                Case "*" : v *= r
                Case "/"
                    If r = 0 Then Throw New SpinError(o.src, ln, Math.Max(0, o.src.code(ln).IndexOf(s.Trim)), s.Trim.Length, "Divide by zero")
                    v \= r
                Case "&" : v = v And r
                Case "<<" : v <<= CInt(r)
                Case ">>" : v >>= CInt(r)
            End Select
        Loop
        Return v
    End Function

    Private Shared Function unary(ByVal o As SpinObj, ByVal ln As Integer, ByVal s As String, ByVal t As List(Of String), ByRef p As Integer) As Long
        Dim bad As New SpinError(o.src, ln, Math.Max(0, o.src.code(ln).IndexOf(s.Trim)), s.Trim.Length, "Expected a constant expression")
        If p >= t.Count Then Throw bad
        Dim k As String = t(p)
        p += 1
        If k = "-" Then Return -unary(o, ln, s, t, p)
        If k = "(" Then
            Dim v As Long = expr(o, ln, s, t, p)
            If p >= t.Count OrElse t(p) <> ")" Then Throw bad
            p += 1
            Return v
        End If
        Dim digits As String = k.Replace("_", String.Empty)
        If k.StartsWith("$") Then Return Convert.ToInt64(digits.Substring(1), 16)
        If k.StartsWith("%%") Then
            Dim q As Long
            For Each ch As Char In digits.Substring(2)
                q = q * 4 + AscW(ch) - 48
            Next
            Return q
        End If
        If k.StartsWith("%") Then Return Convert.ToInt64(digits.Substring(1), 2)
        If Char.IsDigit(k(0)) Then Return Long.Parse(digits)
        Dim found As Long
        If k.Contains("#") Then
            Dim parts() As String = k.Split("#"c)
            Dim i As Integer = o.childNames.FindIndex(Function(n) String.Equals(n, parts(0), StringComparison.OrdinalIgnoreCase))
            If i >= 0 AndAlso o.children(i).cons.TryGetValue(parts(1), found) Then Return found
        ElseIf o.cons.TryGetValue(k, found) OrElse clockNames.TryGetValue(k, found) Then
            Return found
        End If
        Throw New SpinError(o.src, ln, Math.Max(0, o.src.code(ln).IndexOf(k)), k.Length, "Undefined symbol " & k)
    End Function
End Class
