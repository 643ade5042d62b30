' Builds a program from a source file by running an external compiler, linker and helper tools,
' and writes debug and upload values to a target through extd.send. setupcompile must run first:
' it fills compilestr, linkstr and the filestr list of compile units, and compile refuses to start
' while compilestr is empty. compile adds library units for names its pattern finds in the source,
' compiles each unit, links, and reads the size and symbol listings through the doscmd subclasses.
' It then uploads unless only compiling; tool output gathers in errl and parsed compiler messages
' go into the compile result. arrayupload separately sends an Intel HEX or raw file page by page,
' each page acknowledged through control words just below adr.
Imports System.Text.RegularExpressions

Imports vpwidget
Imports vpwidget.globals

''' <summary>
''' State is kept between calls: setupcompile fills compilestr, linkstr and filestr, and compile
''' reads them and appends further units to filestr.
''' </summary>
Public Class arduinoC
    Inherits compilerC

    Public Shared text As String = ag.co(1280445031)
    ''' <summary>
    ''' Read by controlvaraddr, which returns 0 for any index at or past its end.
    ''' </summary>
    Public controlbase As New List(Of Integer)
    ''' <summary>
    ''' Output lines of every tool run in a build. It is cleared at the start of compile and logged
    ''' and joined at its end, and the upload check reads its last two entries.
    ''' </summary>
    Public errl As New List(Of String)
    ''' <summary>
    ''' Three target addresses for debug commands: slot 0 takes a breakpoint id (0 clears it), slot
    ''' 1 a pause flag, and slot 2 is written 0 during each resume.
    ''' </summary>
    Public _dbgptr(2) As Integer
    ''' <summary>
    ''' Option text added after each unit's own options; compile also puts library options in front
    ''' of it.
    ''' </summary>
    Public compilestr As String
    ''' <summary>
    ''' Format string whose single placeholder receives the joined object paths at link time.
    ''' </summary>
    Public linkstr As String
    Public cfgs() As String
    ''' <summary>
    ''' One entry per unit to compile, holding source path, extra options, object path and output
    ''' subfolder.
    ''' </summary>
    Public filestr As New List(Of compileeC)
    ''' <summary>
    ''' Path of a file in the source folder that compile deletes before building; compile's local
    ''' ofs shadows it, hence Me.ofs there.
    ''' </summary>
    Public ofs As String

    Public Sub New()
        ext = ag.co(1280444675)
        id = 8
        haslivevalues = True
        livedit = ag.co(1280444675)
        initvar = ag.co(1280444680)
    End Sub

    ''' <summary>
    ''' Adds one unit per file. The object path is the folder name c joined with the file name, so
    ''' objects land in a subfolder c of the output folder, which compile creates from md. The d
    ''' parameter holds the per-unit extra options and shadows the outer d.
    ''' </summary>
    Private Sub fu(ByVal b() As System.IO.FileInfo, ByVal c As String, ByVal d As String)
        Dim e As System.IO.FileInfo
        For Each e In b
            filestr.Add(New compileeC(e.FullName, d, pcmb(c, e.Name) + ag.co(1280445009), c))
        Next
    End Sub
    ''' <summary>
    ''' Deletes the previous output file, builds the compile and link strings, then lists units.
    ''' Each path in l3 gives a unit with its object beside it and no subfolder. For each path in
    ''' l4, its folder's files matching two patterns become units, plus those of a named subfolder
    ''' when it exists. The output path is returned even if a step failed, with the failure in a
    ''' build message.
    ''' </summary>
    Public Function setupcompile(ByVal l2l As String, ByVal l3 As List(Of String), Optional ByVal l4 As List(Of String) = Nothing) As String
        Dim ofn As String
        Dim f As String
        Dim s As String
        f = pcmb2(extd.userdir, ag.co(1280445016), ag.co(1280444996))
        ofn = pcmb(f, ag.co(1280446202))
        Try
            If System.IO.File.Exists(ofn) Then
                System.IO.File.Delete(ofn)
            End If
        Catch ex As Exception
            ' A failed delete is only reported, together with the folder; setup continues.
            d.lresult.build = ag.co(1280445106) + f
        End Try

        Try
            compilestr = String.Format(ag.co(1280445057), l2l, custom.getdict(ag.co(1280445176), True), custom.getdict(ag.co(1280446082), True))
            linkstr = String.Format(ag.co(1280474790), custom.getdict(ag.co(1280446153), True))
            ' Clearing here drops units from any earlier setup, including library units that
            ' compile appended.
            filestr.Clear()
            For Each s In l3
                filestr.Add(New compileeC(s, String.Empty, s + ag.co(1280445009), String.Empty))
            Next
            If l4 IsNot Nothing Then
                For Each s In l4
                    Dim d As String = IO.Path.GetDirectoryName(s)
                    Dim dcfg As String = pcmb(d, ag.co(1280445160))
                    ' sB is an option naming the subfolder when it exists, otherwise empty, so it
                    ' also serves as the flag tested below.
                    Dim sB As String = If(IO.Directory.Exists(dcfg), ag.co(1280445146) + dcfg + ag.co(1280445120), String.Empty)
                    Dim di As New System.IO.DirectoryInfo(d)
                    Dim dn As String = di.Name
                    Call fu(di.GetFiles(ag.co(1280445135)), dn, sB)
                    Call fu(di.GetFiles(ag.co(1280444731)), dn, sB)
                    ' Any non-empty string compares greater than String.Empty, so this is true
                    ' exactly when the subfolder was found.
                    If sB > String.Empty Then
                        ' Units from the subfolder get the folder and subfolder names joined as
                        ' their object subfolder, keeping them apart from the parent's objects.
                        dn = pcmb(dn, ag.co(1280445160))
                        di = New System.IO.DirectoryInfo(dcfg)
                        Call fu(di.GetFiles(ag.co(1280445135)), dn, sB)
                        Call fu(di.GetFiles(ag.co(1280444731)), dn, sB)
                    End If
                Next
            End If
        Catch ex As Exception
            lresult.build = ag.co(1280444705) + ex.Message
        End Try
        Return ofn
    End Function

    Public Overrides Function getrunner() As runC
        Return New ardsimc
    End Function

    ''' <summary>
    ''' Writes the breakpoint only while debugging; otherwise the call does nothing.
    ''' </summary>
    Public Sub setbkpt(ByVal id As Integer)
        If debugg Then
            extd.send(_dbgptr(0), id, True)
        End If
    End Sub
    Public Sub startdbg()
        extd.paused = 0
    End Sub

    ''' <summary>
    ''' Toggles extd.paused (nonzero becomes 0, zero becomes 1). Pausing sets the pause flag;
    ''' resuming clears the flag and the breakpoint, waits, writes slot 2, waits again, and sets
    ''' breakpoint id again only if paused is still 0 after the waits.
    ''' </summary>
    Public Sub pause(ByVal id As Integer)
        extd.paused = If(extd.paused, 0, 1)
        If extd.paused > 0 Then
            extd.send(_dbgptr(1), 1, True)
        Else
            extd.send(_dbgptr(1), 0, True)
            extd.send(_dbgptr(0), 0, True)
            Threading.Thread.Sleep(50)
            extd.send(_dbgptr(2), 0, True)
            Threading.Thread.Sleep(50)
            If extd.paused = 0 Then
                extd.send(_dbgptr(0), id, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' When running, only sets the pause flag. When paused, it resumes like pause but leaves the
    ''' pause flag at 1 instead of 0, then sets the breakpoint again if paused is still 0.
    ''' </summary>
    Public Sub singlestep(ByVal id As Integer)
        If extd.paused = 0 Then
            extd.send(_dbgptr(1), 1, True)
        Else
            extd.paused = 0
            extd.send(_dbgptr(1), 1, True)
            extd.send(_dbgptr(0), 0, True)
            Threading.Thread.Sleep(50)
            extd.send(_dbgptr(2), 0, True)
            Threading.Thread.Sleep(50)
            If extd.paused = 0 Then
                extd.send(_dbgptr(0), id, True)
            End If
        End If
    End Sub

    Public Sub clearbkpt()
        extd.send(_dbgptr(0), 0, True)
    End Sub

    Public Overrides Function doReset() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' The body is empty, so the function returns the Boolean default, False.
    ''' </summary>
    Public Overrides Function getDocs() As Boolean

    End Function

    Public Overrides Function loadimg(ByVal mode As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns the stored address for index n, or 0 once n reaches the list's end.
    ''' </summary>
    Public Overrides Function controlvaraddr(ByVal n As Integer) As Integer
        If n < controlbase.Count Then
            Return controlbase(n)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns True only when compiling alone or when the upload output ends with the success
    ''' marker; every other path logs errl, sets extd.stresult to 2 and returns False. The try block
    ''' deletes the old output, adds library units found in the source, compiles and links, reads
    ''' size and symbols, then uploads to portd.
    ''' </summary>
    Public Overrides Function compile(ByRef didcom As Boolean) As Boolean
        Dim s As String
        Dim ofn As String
        Dim l2l As List(Of compileParseItem)
        Dim ofs As String
        Dim ue As CompileErr = Nothing
        Dim SysHeaders As New List(Of String)
        Dim obj As New Dictionary(Of String, String)
        Dim ret As LoadResult = lresult
        Dim ldr, srcdir As String
        Dim syslibs As String()
        ofn = Nothing
        l2l = New List(Of compileParseItem)
        ' An empty compilestr means setupcompile has not filled it, so nothing is run.
        If compilestr = String.Empty Then
            ret.Compile.msg = ag.co(1280444772)
            Return False
        End If
        If extd.mono Then
            ret.Compile.msg = ag.co(1280444743)
            Return False
        End If
        srcdir = IO.Path.GetDirectoryName(fn)
        Try
            ofs = srcdir
            Me.ofs = pcmb(ofs, ag.co(1280444819))
            If System.IO.File.Exists(Me.ofs) Then
                System.IO.File.Delete(Me.ofs)
            End If
            errl.Clear()
            obj(ag.co(1280444829)) = ag.co(1280444810)
            ' Names in this comma list are compared against lowercased matches, so only lowercase
            ' entries can match.
            syslibs = ag.co(1280444917).Split(","c)
            Dim m1 As Match
            Dim hf As String()
            hf = System.IO.File.ReadAllLines(fn)
            ' ofn is reused here as the current source line.
            For Each ofn In hf
                m1 = Regex.Match(ofn, ag.co(1280444883))
                If m1.Success Then
                    Dim s1 As String = m1.Groups(1).Value
                    ' A name not in the list becomes a library unit: its source file in the user
                    ' library folder is compiled, and an option naming that folder is put in front
                    ' of compilestr.
                    If Array.IndexOf(syslibs, s1.ToLower) <= -1 Then
                        Dim dir As String
                        dir = pcmb(pcmb2(extd.userdir, ag.co(1280445016), ag.co(1280444873)), m1.Groups(1).Value)
                        Dim sh As String
                        Dim sin As String
                        sh = String.Format(ag.co(1280444473), dir)
                        sin = pcmb(dir, String.Format(ag.co(1280444458), s1))
                        filestr.Add(New compileeC(sin, String.Empty, sin + ag.co(1280445009), String.Empty))
                        compilestr = sh + CType(d, arduinoC).compilestr
                    End If
                End If
            Next
            ProgressD.upd(ag.co(1280444436), 1)
            Dim ac As New BuildCmd
            For Each f As compileeC In filestr
                ' Units with a subfolder get it created under the output folder first, so the
                ' compiler can write the object there.
                If f.md > String.Empty Then
                    ldr = pcmb(ofs, f.md)
                    If Not System.IO.Directory.Exists(ldr) Then
                        System.IO.Directory.CreateDirectory(ldr)
                    End If
                End If
                ' The option prefix depends on the object's ending; the source and object paths
                ' are passed quoted into the format placeholders of f.comp plus compilestr.
                ac.run(ag.co(1280444420) + f.obj, errl, pcmb(ofs, ag.co(1280444539)), String.Format((If(f.obj.EndsWith(ag.co(1280444517)), String.Empty, ag.co(1280444497))) + f.comp + compilestr, ag.co(1280444509) + f.file + ag.co(1280444509), ag.co(1280444509) + f.obj + ag.co(1280444509)), srcdir, obj)
                ' Despite its name, SysHeaders collects the object paths that the link step joins.
                SysHeaders.Add(f.obj)
            Next
            ac.run(ag.co(1280444485), errl, pcmb(ofs, ag.co(1280444599)), String.Format(linkstr, vpwidget.globals.joinc(SysHeaders, ag.co(1280468884))), srcdir, obj)
            ac.run(ag.co(1280444577), errl, pcmb(ofs, ag.co(1280444563)), ag.co(1280444545), srcdir, obj)
            Dim sp As New SizeCmd
            sp.doerr = False
            ' The size and listing steps run with doerr off, and the listing lines rebuild the
            ' symbol table, which the next call writes to the log.
            sp.run(ag.co(1280444654), errl, pcmb(ofs, ag.co(1280444615)), ag.co(1280444208), srcdir, obj)
            Dim sp2 As New ListCmd
            sp2.doerr = False
            sp2.run(ag.co(1280444193), errl, pcmb(ofs, ag.co(1280444183)), ag.co(1280444165), srcdir, obj)
            SymTable.fx(Me, sp2.lines)
            SymTable.fx(Me)
            Dim sp1 As New UploadCmd
            ' A compile-only request stops here with success, before any upload.
            If d.how = compilerC.doS.compileOnly Then
                Return True
            End If

            ProgressD.upd(ag.co(1280444283) + sp.rom + ag.co(1280444266) + sp.ram, 1)
            lresult.load = ag.co(1280444254) + portd.name
            sp1.run(ag.co(1280444325), errl, pcmb(ofs, ag.co(1280444309)), String.Format(custom.getdict(ag.co(1280444295), True), portd.name), srcdir, obj)
            ' A marker in the next-to-last output line falls through to the failure path with the
            ' load text kept; otherwise the last line decides success, and failure clears the load
            ' text.
            If errl(errl.Count - 2).Contains(ag.co(1280444402)) Then
            ElseIf errl(errl.Count - 1).EndsWith(ag.co(1280444394)) Then
                Return True
            Else
                lresult.load = String.Empty
            End If
        Catch ex As Exception
            ' For messages with this prefix, the first seven characters are cut off. The rest
            ' becomes the compile error only if no build, load or compile text is set yet.
            If ex.Message.StartsWith(ag.co(1280444377)) Then
                If (lresult.build = String.Empty) And (lresult.load = String.Empty) And (ret.Compile.Error = String.Empty) Then
                    ret.Compile.Error = ag.co(1280444356) + ex.Message.Substring(7)
                Else
                    If ret.Compile.Error > String.Empty Then
                        If ret.Compile.line > 1 Then
                            Dim n1 As Integer = ret.Compile.line - 1
                            Dim hexfile As String
                            hexfile = pcmb(srcdir, If(ret.Compile.Filename = String.Empty, ag.co(1280446202), ret.Compile.Filename))
                            If IO.File.Exists(hexfile) Then
                                Dim hf As String()
                                hf = IO.File.ReadAllLines(hexfile)
                                ret.Compile.l1 = hf(n1 - 1)
                                ret.Compile.l2 = hf(n1)
                                ' The line after the error is taken only when the file has one,
                                ' else left empty.
                                ret.Compile.l3 = If(n1 + 1 < hf.Length, hf(n1 + 1), String.Empty)
                            End If
                        End If
                    End If
                End If
            Else
                ret.Compile.Error = ag.co(1280443957) + ex.Message
            End If
        End Try
        For Each s In errl.ToArray
            lresult.logm(s)
        Next
        lresult.logstr = vpwidget.globals.joinc(errl, vbCrLF)
        extd.stresult = 2
        Return False
    End Function

    ''' <summary>
    ''' Symbol table shared by all instances and keyed by name, so a name listed twice keeps its
    ''' last entry.
    ''' </summary>
    Private NotInheritable Class SymTable
        Public Shared syms As New Dictionary(Of String, Sym)

        Public NotInheritable Class Sym
            Public addr As Integer
            Public size As Integer
            Public name As String
            Public kind As String
            Public typ As Char
            ''' <summary>
            ''' Addresses above this base are stored as offsets from it: an address of ramofs plus
            ''' 0x100 becomes 0x100.
            ''' </summary>
            Private Shared ramofs As Integer = Integer.Parse(ag.co(1280445767), Globalization.NumberStyles.HexNumber)

            Public Sub New(ByVal hexaddr As String, ByVal sz As String, ByVal nm As String, ByVal knd As String)
                kind = knd
                addr = Integer.Parse(hexaddr, Globalization.NumberStyles.HexNumber)
                If addr > ramofs Then
                    addr = addr - ramofs
                End If
                ' fx has already turned the hex size field into decimal text before it reaches
                ' here.
                size = vali(sz)
                name = nm
            End Sub

            Public Overrides Function ToString() As String
                Return String.Format(ag.co(1280445872), name, addr, size)
            End Function
        End Class

        ''' <summary>
        ''' With the symbol listing (lines of address, size, kind and name), the table is read
        ''' anew; without it, the symbols read are written to the compiler's log.
        ''' </summary>
        Public Shared Sub fx(ByVal c As arduinoC, Optional ByVal lines As List(Of String) = Nothing)
            If lines Is Nothing Then
                For Each s As Sym In syms.Values
                    c.lresult.logm(s.ToString)
                Next
                Return
            End If
            syms.Clear()
            For Each l As String In lines
                ' Fields split on spaces and tabs, with empty ones dropped. Lines with fewer than
                ' four fields or a non-hex first field, such as headers, are skipped; the fourth
                ' field is the key and anything after it is ignored.
                Dim f As String() = l.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim a As Integer
                If f.Length < 4 OrElse Not Integer.TryParse(f(0), Globalization.NumberStyles.HexNumber, Nothing, a) Then Continue For
                syms(f(3)) = New Sym(f(0), CStr(Integer.Parse(f(1), Globalization.NumberStyles.HexNumber)), f(3), f(2))
            Next
        End Sub
    End Class

    Private NotInheritable Class BuildCmd : Inherits doscmd
        ''' <summary>
        ''' A compiler message "file:line: text": file, line and text become the compile error.
        ''' </summary>
        Private Sub fz(ByVal m As Match)
            With d.lresult.Compile
                .Filename = m.Groups(1).Value
                .line = vali(m.Groups(2).Value)
                .Error = m.Groups(3).Value
            End With
        End Sub

        ''' <summary>
        ''' Each stderr line is logged with a prefix. It is parsed only while no error line is
        ''' known, and patterns are tried in order, so the first match decides. Unmatched lines
        ''' without the marker prefix leave stresult alone; in every other case stresult becomes 5.
        ''' </summary>
        Public Overrides Sub errout(ByVal s As String)
            Dim ret As LoadResult
            Dim m As Match
            errl.Add(ag.co(1280445685) + s)
            ret = d.lresult
            If ret.Compile.line = 0 Then
                m = Regex.Match(s, ag.co(1280445693))
                If m.Success Then
                    ret.Compile.Error = m.Groups(1).Value
                Else
                    m = Regex.Match(s, ag.co(1280445654))
                    If m.Success Then
                        Call fz(m)
                    Else
                        m = Regex.Match(s, ag.co(1280445236))
                        If m.Success Then
                            Call fz(m)
                        Else
                            m = Regex.Match(s, ag.co(1280445206))
                            If m.Success Then
                                ret.Compile.Error = ag.co(1280445285) + m.Groups(1).Value
                                ' These branches set the line back to 0, so a later message can
                                ' still supply a line number.
                                ret.Compile.line = 0
                            Else
                                m = Regex.Match(s, ag.co(1280445277))
                                If m.Success Then
                                    ret.Compile.Error = ag.co(1280445352) + m.Groups(3).Value
                                    ret.Compile.Filename = m.Groups(1).Value
                                    ret.Compile.line = 0
                                Else
                                    m = Regex.Match(s, ag.co(1280445321))
                                    If m.Success Then
                                        ret.Compile.Error = ag.co(1280445395) + m.Groups(2).Value
                                    Else
                                        If Not s.StartsWith(ag.co(1280445389)) Then
                                            Exit Sub
                                        End If
                                        ret.Compile.Error = s
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            extd.stresult = 5
        End Sub
    End Class

    Private NotInheritable Class ListCmd : Inherits doscmd
        Public lines As New List(Of String)
        ''' <summary>
        ''' Each stdout line is kept for SymTable.fx.
        ''' </summary>
        Public Overrides Sub stdout(ByVal s As String)
            lines.Add(s)
        End Sub
    End Class
    Private NotInheritable Class SizeCmd : Inherits doscmd
        Public rom, ram As String
        Private sized As Boolean
        ''' <summary>
        ''' rom starts as Nothing, which VB compares equal to String.Empty, so the first line only
        ''' sets a placeholder. Each later line is parsed into flash, data and bss, and the last one
        ''' wins: flash 1000, data 20 and bss 180 give rom 1020 and ram 200.
        ''' </summary>
        Public Overrides Sub stdout(ByVal s As String)
            If rom = String.Empty Then
                rom = ag.co(1280469873)
            Else
                Dim m As Match
                Dim flash, data, bss As Integer
                m = Regex.Match(s, ag.co(1280444929))
                flash = vali(m.Groups(1).Value)
                data = vali(m.Groups(2).Value)
                bss = vali(m.Groups(3).Value)
                ram = (data + bss).ToString
                rom = (flash + data).ToString
            End If
        End Sub
    End Class
    Private NotInheritable Class UploadCmd : Inherits doscmd
        Dim writing As Boolean
        ''' <summary>
        ''' Runs per character. A '#' advances progress by 2 only after a line starting with the
        ''' marker has been seen. A carriage return checks the buffered line for that marker, and
        ''' False is always returned.
        ''' </summary>
        Public Overrides Function errout(ByVal b1 As Char) As Boolean
            Dim s As String
            Select Case b1
                Case "#"c
                    If writing Then
                        ProgressD.upd(Nothing, 2)
                    End If
                Case vbCr
                    s = sb.ToString.Trim
                    If s.StartsWith(ag.co(1280444966)) Then
                        writing = True
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Lines go into errl without a prefix, so compile's upload check sees the tool's own last
        ''' lines.
        ''' </summary>
        Public Overrides Sub errout(ByVal s As String)
            errl.Add(s)
        End Sub
    End Class

    ''' <summary>
    ''' md is the output subfolder created before compiling; it stays empty for units written
    ''' directly to the output folder.
    ''' </summary>
    Public Class compileeC
        Public file, comp, obj, md As String
        Public Sub New(ByVal f As String, ByVal c As String, ByVal o As String, ByVal m As String)
            file = f
            comp = c
            obj = o
            md = m
        End Sub
    End Class

End Class

''' <summary>
''' Shared state for a single upload at a time. Pages go out at adr, and adr minus 12, 8 and 4 take
''' the page check value, page address and page length; confirm reads the target's replies from the
''' last two channels.
''' </summary>
Public Class arrayupload
    Private Shared ar As Byte()
    Private Shared uf As Byte()
    Private Shared adr As Integer
    Private Shared lastaddr As Integer
    Private Shared rectype As Integer
    Private Shared ufptr As Integer
    Private Shared txpage As Integer
    ' Bytes of the record at ufptr that went out at the end of the last page.
    Private Shared skip As Integer
    Private Shared numhex As Integer
    Private Shared chksum As Integer
    Private Shared numbytes As Integer
    Private Shared chsum As Integer
    Public Shared f As String
    Public Shared msg As String

    ''' <summary>
    ''' Converts an ASCII hex digit: digits below 59 lose 48, 'A' to 'F' lose 55, and 'a' to 'f'
    ''' lose 87, so 'B' (66) gives 11. Bytes from 103 up match no case and give 0.
    ''' </summary>
    Private Shared Function hexval(ByVal a As Byte) As Integer
        Select Case a
            Case Is < 59
                Return a - 48
            Case Is < 71
                Return a - 65 + 10
            Case Is < 103
                Return a - 97 + 10
        End Select
    End Function
    ''' <summary>
    ''' Fills ar with one 256-byte page from the HEX records starting at ufptr. It returns True at
    ''' the end record and False when the next data lies outside the page; numhex is the highest
    ''' filled offset, and numbytes sums the byte values placed.
    ''' </summary>
    Public Shared Function getchunk() As Boolean
        numhex = 0
        numbytes = 0
        While True
            If uf(ufptr) <> asc(":"c) Then
                Throw New Exception(ag.co(1280483775) + CStr(ufptr))
            End If
            ' Only the low digit of the record type at positions 7 and 8 is read; type 1 marks the
            ' end, and ufptr stays on that record.
            rectype = hexval(uf(ufptr + 8))
            If rectype = 1 Then
                Return True
            End If
            Dim n, bz, addr As Integer
            ' The layout is ':' then count (2 digits), address (4 digits), type (2 digits), data
            ' and checksum (2 digits).
            n = (hexval(uf(ufptr + 1)) << 4) + hexval(uf(ufptr + 2))
            addr = (hexval(uf(ufptr + 3)) << 12) + (hexval(uf(ufptr + 4)) << 8) + (hexval(uf(ufptr + 5)) << 4) + hexval(uf(ufptr + 6))
            If numhex = 0 Then
                ' The page start is the first record's address (past the bytes already sent)
                ' rounded down to 256, e.g. 0x1234 gives 0x1200; the buffer is zeroed so gaps
                ' between records go out as 0.
                txpage = ((addr + skip) >> 8) << 8
                For bz = 0 To 255
                    ar(bz) = &H0
                Next
            End If
            If n > 255 Then
                Throw New Exception(ag.co(1280483733) + CStr(ufptr))
            End If
            Dim offset As Integer = addr - txpage
            ' A record whose bytes still to send start outside the current 256-byte page returns
            ' False without moving ufptr, so the next call starts a new page with that record.
            If addr + skip < txpage Or addr + skip - 256 >= txpage Then
                Return False
            End If
            chksum = 0
            For bz = 0 To n - 1
                ' With skip set, the page can begin after the record's address. For example, a
                ' 16-byte record at 0x12F8 with skip 8 gives txpage 0x1300 and offset -8, so bytes
                ' 8 to 15 fill offsets 0 to 7.
                Dim v As Integer = (hexval(uf(ufptr + 2 * bz + 9)) << 4) + hexval(uf(ufptr + 2 * bz + 10))
                chksum += v
                ' Bytes past the page end are left for the next page.
                If bz >= skip AndAlso offset + bz < 256 Then ar(offset + bz) = CByte(v) : numbytes += v
            Next
            chksum += (addr >> 8) + (addr And 255) + n
            ' The checksum is the two's complement of the byte sum. Count 2, address 0x0010 and
            ' data 01 02 add to 0x15, giving 256 - 21 = 235 (0xEB).
            chksum = (256 - (chksum And 255)) And 255
            bz = (hexval(uf(ufptr + 9 + n * 2)) << 4) + hexval(uf(ufptr + 10 + n * 2))
            If chksum <> bz Then
                Throw New Exception(ag.co(1280483720) + CStr(ufptr))
            End If
            ' A record of 16 bytes at offset 0x30 raises numhex to at least 64.
            numhex = Math.Max(numhex, Math.Min(offset + n, 256))
            ' A record that runs past the page end ends the page, and its rest starts the next.
            If offset + n > 256 Then skip = 256 - offset : Return False
            skip = 0
            ' The advance of 2n+13 covers the 11 fixed characters and the 2n data digits, plus two
            ' more, so each record is taken to end in a two-byte line break.
            ufptr += (n * 2 + 13)
        End While
    End Function
    ''' <summary>
    ''' Sends npg and the page address, then waits up to about a second for the page address to
    ''' echo. It then sends the length and waits for the -1 marker before reading the result. A
    ''' result of -1 succeeds and resets the retry count; below -2 it throws; any other result
    ''' sleeps and returns False so the caller resends.
    ''' </summary>
    Private Shared Function confirm(ByVal npg As Integer) As Boolean
        extd.send(adr - 12, npg, False)
        extd.send(adr - 8, txpage, True)
        If extd.stresult > 0 Then
            Throw New Exception(ag.co(1280483838))
        End If

        Dim lc2 As Integer
        For lc2 = 0 To 100
            System.Threading.Thread.Sleep(10)
            If d.dat.ch(d.dat.ch.Count - 2).getint = txpage Then Exit For
        Next
        ' After a full For loop lc2 is 101, so this fires only when the echo never came.
        If lc2 > 100 Then Throw New Exception(ag.co(1280483816))

        extd.send(adr - 4, numhex, True)
        Dim result As Integer = 1
        For lc2 = 0 To 100
            System.Threading.Thread.Sleep(10)
            If d.dat.ch(d.dat.ch.Count - 2).getint = -1 Then
                result = d.dat.ch(d.dat.ch.Count - 1).getint
            End If
            If result <= 0 Then Exit For
        Next
        If result < -2 Then Throw New Exception(ag.co(1280483777) + CStr(result))
        If result = -1 Then
            lastaddr = 0
            Return True
        Else
            ' lastaddr counts failures in a row: 21 are retried, and the 22nd throws.
            If lastaddr > 20 Then
                Throw New Exception(ag.co(1280483366) + CStr(ufptr))
            End If
            System.Threading.Thread.Sleep(100)
            lastaddr += 1
            Return False
        End If
    End Function

    Public Shared Sub doup()
        Using od As New OpenFileDialog
            od.Filter = ag.co(1280483338)
            If od.ShowDialog(mf) <> DialogResult.OK Then Exit Sub
            extd.msg(doup(od.FileName), ag.co(1280461242))
        End Using
    End Sub
    ''' <summary>
    ''' doUp2 runs under the progress dialog and always returns True; its outcome comes back through
    ''' msg.
    ''' </summary>
    Public Shared Function doup(ByVal fn As String) As String
        f = fn
        ProgressD.run(md, ag.co(1280444325), 500000, AddressOf doUp2, Nothing, Nothing)
        Return msg
    End Function
    Public Shared Function doUp2() As Boolean
        Dim w As Integer
        ' The control words sit just below adr, which lies at the end of the configured variable
        ' area.
        adr = d.cfg.varptr + d.cfg.varlen
        uf = System.IO.File.ReadAllBytes(f)
        Const pgsz As Integer = 512
        ' Both control words are set to -1 before any page is sent.
        extd.send(adr - 8, -1, False)
        extd.send(adr - 4, -1, True)
        ' ReDim with upper bound 512 gives 513 bytes, enough for a full binary page.
        ReDim ar(pgsz)
        w = uf.Length
        Dim p As Double
        ' confirm reads the last two channels, so at least two are needed and the last must carry
        ' the expected name.
        If d.dat.ch.Count < 2 OrElse d.dat.ch(d.dat.ch.Count - 1).name <> ag.co(1280483436) Then
            msg = ag.co(1280483423)
            Return True
        End If
        Try
            If f.ToLower.EndsWith(ag.co(1280483582)) Then
                lastaddr = 0
                While d.connected
                    Dim p1 As Boolean
                    ' The whole file is sent again from the start each time the final confirm
                    ' fails.
                    ufptr = 0 : skip = 0
                    chsum = 0
                    While Not p1 'chunk upload
                        p1 = getchunk()
                        ' Progress moves by 10 each time ufptr passes another tenth of the file.
                        If ufptr > p * w Then
                            ProgressD.upd(String.Empty, 10)
                            p += 0.1
                        End If
                        chsum += numbytes
                        If numhex > 0 Then
                            While d.connected 'page upload.
                                ' A full 256 bytes go out even when numhex is smaller; the check
                                ' value is the byte sum plus numhex plus the page address.
                                extd.send(adr, ar, 256, False, True)
                                If confirm(numbytes + numhex + txpage) Then Exit While
                            End While

                        End If
                    End While
                    ' p1 is declared inside the loop but VB keeps its value between passes, so it
                    ' is reset here. Zero page and length then tell the final confirm that chsum
                    ' is the whole-file total.
                    txpage = 0 : numhex = 0 : p1 = False
                    If confirm(chsum) Then
                        msg = ag.co(1280483556)
                        Return True
                    End If
                End While
            Else
                While d.connected
                    ufptr = 0
                    chsum = 0
                    While ufptr < w
                        ' Binary images go out in 512-byte pages, each at its offset in the file
                        ' and the last one shorter; ufptr moves on only after confirm, so a failed
                        ' page is resent.
                        numhex = Math.Min(pgsz, w - ufptr)
                        txpage = ufptr
                        Dim x As Integer
                        chksum = 0
                        For x = 0 To numhex - 1
                            ar(x) = uf(ufptr + x)
                            chksum += ar(x)
                        Next
                        extd.send(adr, ar, numhex, True, True)
                        ' Only confirmed pages add to chsum, and a 1300-byte file goes out as 512,
                        ' 512 and 276 bytes at offsets 0, 512 and 1024.
                        If confirm(chksum + txpage + numhex) Then
                            chsum += chksum
                            ufptr += pgsz
                        End If
                    End While
                    txpage = 0 : numhex = 0
                    If confirm(chsum) Then
                        msg = ag.co(1280483548)
                        Return True
                    End If
                End While
            End If
        Catch ex As Exception
            ' Any failure ends the upload with its message prefixed.
            msg = ag.co(1280491322) + ex.Message
            Return True
        End Try
        ' Reached only when the connection drops before the final confirm succeeds.
        msg = ag.co(1280506414)
        Return True
    End Function

End Class

''' <summary>
''' An item of the compile's parse list.
''' </summary>
Public Class compileParseItem
End Class
