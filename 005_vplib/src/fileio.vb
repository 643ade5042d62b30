' Moves the program's data between files and memory: it reads command-line options, loads and
' saves configuration text, and reads and writes recorded samples as CSV or tab-separated text, as
' MAT-file level 4 binaries and as images. Saving enters at doSave, which picks a writer by file
' extension, and opening enters at doOpen, which picks a reader the same way. Text data files
' carry configuration lines above an "index" heading, so opencsv passes them to the config parser
' through readCfgFile before it reads columns. Readers place values where the graphs look for them
' through putv: frame channels go into extd.qsdata and other channels into the sample ring
' d.dat.vals. savemat and openmat share one layout: single-precision column vectors named after
' channels, plus the scalars t0, dt and stopfile.
Imports System.Text
Imports System.IO

Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Windows.Forms
Imports vpwidget



Public Class fileio
    ''' <summary>
    ''' Running row number for snapshot rows (savecsv with doall = 2 in a tab-separated file); it is
    ''' shared and only grows, so successive appends to one log keep counting.
    ''' </summary>
    Public Shared samplen As Integer

    ''' <summary>
    ''' Element 0 is skipped. Options match on a lowercased prefix, so "-FILE" counts as "-fi",
    ''' while paths keep the argument's own case. "-fi" and "-lo" take the next argument as their
    ''' value and step i past it, so that value is not parsed as an option itself. Arguments are
    ''' applied in order, so a later file name replaces an earlier one in startupopt.fn.
    ''' </summary>
    Public Shared Sub parseCommandLine(ByVal sall() As String)
        Dim tmp As String
        Dim num As Integer = sall.Length
        For i As Integer = 1 To num - 1
            tmp = sall(i).ToLower
            If tmp.StartsWith("-fi") Then
                i += 1
                startupopt.run = True
                startupopt.fn = Path.GetFullPath(sall(i))

            ElseIf tmp.StartsWith("-lo") Then
                i += 1
                startupopt.logf = Path.GetFullPath(sall(i))
            ElseIf tmp.StartsWith("-ra") Then
                ' The value is read from the same argument, after the option: "-ra100" gives 100.
                startupopt.rate = vali(tmp.Substring(3))
            ElseIf tmp.StartsWith("-ti") Then
                ' "-ti60" sets endsec to sixty seconds after the moment the arguments are parsed.
                startupopt.endsec = Date.Now.AddSeconds(vali(tmp.Substring(3)))
            ElseIf tmp.EndsWith(".vpnxt") Then
                ' A plugin that fails to load is ignored, and the remaining arguments are still
                ' parsed.
                Try
                    Plugins.addNewComp(sall(i))
                Catch ex As Exception
                End Try

            Else
                ' Any other argument is a file to open for editing; when "-fi" is also given, run
                ' and edit both end up set.
                startupopt.fn = Path.GetFullPath(sall(i))
                startupopt.edit = True
            End If
        Next
    End Sub


    ''' <summary>
    ''' When doall is above zero only the data formats are offered, because the image writers in
    ''' doSave ignore allMode.
    ''' </summary>
    Public Shared Sub doSavedial(Optional ByVal doall As Integer = 0)
        Using sf As New SaveFileDialog
            If doall > 0 Then
                sf.Filter = "CSV Spreadsheet (*.csv)|*.csv|Tab Separated Values (*.txt)|*.txt|Matlab data (*.mat)|*.mat"
            Else
                sf.Filter = "CSV Spreadsheet (*.csv)|*.csv|Tab Separated Values (*.txt)|*.txt|Matlab data (*.mat)|*.mat|Screenshots (*.png)|*.png|JPEG images (*.jpg)|*.jpg"
            End If

            ' inmsg stays True while the modal dialog is open and is cleared after it closes,
            ' whether or not a file was chosen.
            inmsg = True
            sf.InitialDirectory = extd.datadir
            If sf.ShowDialog(mf) = System.Windows.Forms.DialogResult.OK Then
                ' newfile True makes savecsv write fresh headers rather than append.
                fileio.doSave(sf.FileName, doall, True)
            End If
        End Using
        inmsg = False
    End Sub

    ''' <summary>
    ''' Chooses the writer by the lowercased extension of f; allMode passes through as the doall of
    ''' savecsv and savemat. Exceptions escaping a writer are traced, not raised.
    ''' </summary>
    Public Shared Sub doSave(ByVal f As String, ByVal allMode As Integer, ByVal newfile As Boolean)
        Try
            mf.Cursor = Cursors.WaitCursor

            Select Case IO.Path.GetExtension(f).ToLower
                Case ".jpg"
                    ' The JPEG and PNG cases both write the picture that makepic returns.
                    SaveJPG(makepic, f, 100)

                Case ".csv"
                    savecsv(f, ",", allMode, newfile)

                Case ".png"
                    makepic.Save(f)

                Case ".txt"
                    savecsv(f, vbTab, allMode, newfile)
                Case ".mat"
                    savemat(f, allMode)
                Case Else
                    Tracer("Error - do not understand " & f, 0)
            End Select

            mf.Cursor = Cursors.Arrow
            ' The file name is traced after every case, including an unrecognised extension.
            Tracer(f, 0)
        Catch
            Tracer("error writing to " & f, 0)
        End Try
    End Sub


    Public Shared Sub doOpen(Optional ByVal doall As Boolean = False)
        Using odi As New OpenFileDialog
            odi.Filter = "CSV Spreadsheet (*.csv)|*.csv|Tab Separated Values (*.txt)|*.txt|Matlab data (*.mat)|*.mat"
            odi.InitialDirectory = extd.datadir
            inmsg = True
            If (odi.ShowDialog(mf) = System.Windows.Forms.DialogResult.OK) Then
                ' The text after the last dot, lowercased, picks the reader; a name with no dot
                ' yields the whole name and falls to the error case.
                Dim LastPart As String = odi.FileName.Substring(odi.FileName.LastIndexOf(".") + 1).ToLower
                Try
                    mf.Cursor = Cursors.WaitCursor
                    Select Case LastPart
                        Case "csv"
                            opencsv(odi.FileName, ",")

                        Case "txt"
                            opencsv(odi.FileName, vbTab)
                        Case "mat"
                            openmat(odi.FileName)

                        Case Else
                            Tracer("Error - do not understand " & odi.FileName, 0)
                    End Select
                    mf.Cursor = Cursors.Arrow
                    Tracer(odi.FileName, 0)
                Catch
                    Tracer("error opening " & odi.FileName, 0)
                End Try
            End If
            inmsg = False
        End Using
    End Sub
    ''' <summary>
    ''' Applies config lines in a fixed order: reset the view, parse into d.cfg, let extd finish its
    ''' derived settings, then show the configured start view. Only vpex errors are reported here,
    ''' with their link; other exceptions reach the caller.
    ''' </summary>
    Public Shared Sub processcfg(ByVal s() As String)
        Try
            firstView()
            d.cfg.process(d, s)
            extd.finishcfg(d)
            switchTo(extd.startview)
        Catch ex As vpex
            extd.errmsg(ex, "Error in config file", ex.link)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads lines up to a [data] marker (csv is False, so an "index" line does not stop it); if
    ''' reading raises vpex, nothing is applied.
    ''' </summary>
    Public Shared Sub readcfg(ByVal f As String)
        Dim Reader As StreamReader = Nothing
        Dim s() As String
        Try
            Reader = New StreamReader(f)
            s = fileio.readCfgFile(Reader, False)

        Catch ex As vpex
            If Not Reader Is Nothing Then
                Reader.Dispose()
            End If
            extd.errmsg(ex, "Error reading cfg file " & f, ex.link)
            Exit Sub
        End Try
        processcfg(s)
    End Sub

    ''' <summary>
    ''' Writes the text that extd.getcfgtext builds, the same text savecsv puts at the top of mode 0
    ''' data files.
    ''' </summary>
    Public Shared Sub savecfg(ByVal f As String)
        Dim Writer As StreamWriter = Nothing
        Try
            Writer = New StreamWriter(f)
            Writer.Write(extd.getcfgtext)
            Writer.Close()
        Catch ex As vpex
            Try
                Writer.Close()
            Catch ex2 As Exception

            End Try
            If Not Writer Is Nothing Then
                Writer.Dispose()
            End If
            extd.errmsg(ex, "Error writing to cfg file " & f, ex.link)
        End Try
    End Sub


    ''' <summary>
    ''' The reader is shared with the caller, which goes on reading data lines from where this
    ''' stops. Carriage returns are stripped from each line. The [data] test ignores case; the
    ''' "index" test is case-sensitive and applies only when csv is True.
    ''' </summary>
    Public Shared Function readCfgFile(ByRef r As StreamReader, ByVal csv As Boolean) As String()
        Dim rval As New List(Of String)
        Dim tmp As String
        While Not r.EndOfStream
            tmp = r.ReadLine.Replace(Chr(13), String.Empty)
            ' The marker line is consumed but not returned, leaving the reader at the first line
            ' after it: [data], or in data files the "index" heading savecsv and savecsvgen write.
            ' If no marker is present, the whole file is returned.
            If tmp.ToLower.StartsWith("[data]") OrElse (csv AndAlso tmp.StartsWith("index")) Then
                Exit While
            End If
            rval.Add(tmp)
        End While
        Return rval.ToArray
    End Function

    ''' <summary>
    ''' Appends column chselect of every data row to listS, converted with val. readCfgFile skips
    ''' any config lines and the "index" heading, so for a file from savecsvgen chselect 1 gives the
    ''' 600 byte values and 0 gives their row numbers.
    ''' </summary>
    Public Shared Sub opencsvgen(ByVal filename As String, ByVal spacer As Char, ByVal chselect As Integer, ByRef listS As List(Of Double))
        Dim Reader As StreamReader = Nothing
        Dim Tokens() As String
        Reader = New StreamReader(filename)
        readCfgFile(Reader, True)
        While Not Reader.EndOfStream
            Tokens = Reader.ReadLine.Split(spacer)
            listS.Add(val(Tokens(chselect)))
        End While
    End Sub


    ''' <summary>
    ''' Writes a two-column table: an "index" heading, then rows 0 to 599 holding each byte of b as
    ''' an integer, so b needs at least 600 elements.
    ''' </summary>
    Public Shared Sub savecsvgen(ByVal filename As String, ByVal sp As Char, ByVal b() As Byte)
        Dim writer As StreamWriter = Nothing
        writer = New StreamWriter(filename)
        writer.WriteLine("index" & sp & "channel1")
        With extd
            For i As Integer = 0 To 599
                writer.WriteLine("{0}{1}{2}", i, sp, CInt(b(i)))

            Next
        End With
        writer.Close()
    End Sub


    Public Shared Sub opencsv(ByVal filename As String, ByVal sp As Char)
        Dim Reader As StreamReader = Nothing
        Dim s() As String
        Dim i As Integer
        Dim j As Integer
        Dim buf() As Byte
        ReDim buf(4)
        Try
            ' The view and running state are cleared first, so a loaded file replaces what was
            ' shown rather than merging with it.
            firstView()
            restartclean()
            Reader = New StreamReader(filename)
            d.cfg.wirePacketLen = 8             ' reset this to the default
            ' The config lines are everything above the "index" heading; readCfgFile leaves the
            ' reader on the names row.
            d.cfg.process(d, readCfgFile(Reader, True))
            extd.finishcfg(d)
            ' The doers take the file's config as they take a link's (the Values list its channels).
            For Each o As ExtData.doer In extd.obj.Values
                o.dothis(3, Nothing)
            Next

            ' These two lines match the names row and units row that savecsv writes after the
            ' header. Each column is read into the channel its name names (index and time name none).
            Dim names() As String = Reader.ReadLine.Split(sp)
            Reader.ReadLine()           ' ignore the channel units
            j = 0
            ' putv ORs frame channels into qsdata, so the frame has to start at zero.
            Array.Clear(extd.qsdata, 0, extd.qsdata.Length)
            While Not Reader.EndOfStream
                s = Reader.ReadLine.Split(sp)
                ' Only columns that have both a value and a name are read, so short or over-long
                ' rows do not fail.
                For i = 0 To Math.Min(s.Length, names.Length) - 1
                    putv(d.dat.lookup(names(i), False), j, val(s(i)))
                Next
                j += 1
            End While
            ' nowintidx marks the end of the loaded data in ints: 100 rows with intspacket 8 give
            ' 800, which savecsv and savemat then use as the recorded length.
            d.dat.nowintidx = j * d.dat.intspacket
            Reader.Dispose()
            extd.infile = True
        Catch ex As Exception
            If Not Reader Is Nothing Then
                Reader.Dispose()
            End If
            extd.errmsg(ex, "Error reading from " & filename, String.Empty)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Puts v (user units) of channel c at sample row r where the graphs read it: a frame channel's
    ''' bits in the scope frame (extd.qsdata), another channel at its place in the sample ring.
    ''' </summary>
    Private Shared Sub putv(ByVal c As extch, ByVal r As Integer, ByVal v As Double)
        ' A column whose name matches no channel (lookup gives Nothing) is skipped.
        If c Is Nothing Then Return
        Dim k As Integer = c.boffset
        ' Frame channels share one word of qsdata, each at its own bit offset decV1, which is why
        ' the value is ORed in.
        If c.isframe AndAlso r < extd.qsdata.Length Then
            extd.qsdata(r) = extd.qsdata(r) Or (c.mul(v) << c.decV1)
        ElseIf Not c.isframe AndAlso k < d.dat.intspacket AndAlso r * d.dat.intspacket + k < d.dat.vals.Length Then
            d.dat.vals(r * d.dat.intspacket + k) = c.mul(v)
        End If
    End Sub

    ''' <summary>
    ''' Writes graph 0's channels. doall chooses the rows: 2 appends one snapshot row of current
    ''' values, 1 dumps the ring samples recorded since the previous such save, and 0 writes the
    ''' visible graph range. Mode 1 writes the 1024-word frame whatever doall is. A new file gets
    ''' headers; an existing file with newfile False is appended to without them.
    ''' </summary>
    Public Shared Sub savecsv(ByVal fileName As String, ByVal sp As Char, ByVal doall As Integer, ByVal newfile As Boolean)
        Dim Writer As StreamWriter = Nothing
        Dim edit As New Generic.List(Of String)
        Dim eachline As New Text.StringBuilder
        Dim uni As String
        Dim xscale As Double
        Dim ti As Double

        If extd.allgraphs.Count = 0 Then
            extd.msg("No graphs to print", "warning!")
            Exit Sub
        End If
        Try
            uni = String.Empty

            ' A missing file always gets headers, even when the caller asked to append.
            If Not IO.File.Exists(fileName) Then
                newfile = True
            End If
            If newfile Then
                Writer = New StreamWriter(fileName)

                ' In mode 0 the config text goes first, and opencsv reads it back through
                ' readCfgFile up to the "index" line below.
                If extd.mode = 0 Then
                    Writer.Write(extd.getcfgtext)
                End If
                Writer.WriteLine("index" & sp & "time(us)")

                ' Only non-comma files carry an index column; comma files start each row with the
                ' time.
                If sp <> "," Then
                    edit.Add("index")
                End If
                edit.Add("time")


            Else
                Writer = New StreamWriter(fileName, True)

            End If

            If xscale < 0 Then
                xscale = 1
            End If

            ti = 0

            ' The time step between rows starts as graph 0's time per pixel.
            xscale = extd.allgraphs(0).timePixel
            Dim thisg As graphV = extd.allgraphs(0)
            If extd.mode = 1 Then
                ' In mode 1 this reduces to timeFrame / 1023, the step between the 1024 frame
                ' words.
                xscale = ((thisg.timeScreen / 1023) * extd.timeFrame) / thisg.timeScreen
            End If
            ' Picks a unit prefix that leaves the step at 1 or more: 0.00002 falls under 0.001,
            ' giving "micro" and 20. Steps of 1000 or more become 0.
            Select Case xscale
                Case Is < 0.000001
                    uni = "nano"
                    xscale = xscale * 1000000000
                Case Is < 0.001
                    uni = "micro"
                    xscale = xscale * 1000000
                Case Is < 1
                    uni = "mili"
                    xscale = xscale * 1000
                Case Is < 1000
                    uni = String.Empty
                    xscale = xscale * 1

                Case Else
                    xscale = 0
            End Select


            ' A rate from "-ra" replaces the step in mode 0, without changing the unit written in
            ' the units row.
            If extd.mode = 0 And startupopt.rate > 0 Then
                xscale = startupopt.rate
            End If
            ' The names row holds the index (tab files only), time and the channel names, and the
            ' units row follows the same columns; opencsv uses the names row to place columns and
            ' skips the units row.
            If newfile Then
                For i As Integer = 0 To thisg.numch - 1
                    edit.Add(thisg.ch(i).ext.name)
                Next
                Writer.WriteLine(joinc(edit, sp))
                edit.Clear()

                If sp <> "," Then
                    edit.Add("units")
                End If

                edit.Add(uni)
                For i As Integer = 0 To thisg.numch - 1
                    edit.Add(thisg.ch(i).ext.unit)
                Next
                Writer.WriteLine(joinc(edit, sp))
                edit.Clear()
            End If



            If extd.mode = 1 Then
                ' Each value is decoded from the frame word, scaled by div and rounded to three
                ' decimals: 1.23456 gives CInt(1234.56) / 1000 = 1.235. Times are rounded to whole
                ' numbers.
                For i As Integer = 0 To 1023
                    If sp <> "," Then
                        edit.Add(String.Format("{0}", i))
                    End If
                    edit.Add(Convert.ToInt32(ti).ToString)
                    For Each c As graphCh In thisg.ch
                        edit.Add(String.Format("{0}", CInt(1000 * c.ext.div(c.ext.decode(extd.qsdata(i)))) / 1000))

                    Next
                    ti += xscale

                    Writer.WriteLine(joinc(edit, sp))

                    edit.Clear()
                Next


            Else

                ' doall = 2 writes one row of the channels' current values stamped with the clock
                ' time, so repeated appends build a log.
                If doall = 2 Then
                    If sp <> "," Then
                        edit.Add(String.Format("{0}", samplen))
                        samplen += 1
                    End If
                    edit.Add(String.Format("{0}", Date.Now))

                    For Each c As graphCh In thisg.ch
                        edit.Add(String.Format("{0}", CInt(1000 * c.ext.div(c.ext.getdbl)) / 1000))
                    Next
                    Writer.WriteLine(joinc(edit, sp))
                    edit.Clear()

                ElseIf doall = 1 Then
                    ' doall = 1: ts is the sample step in packets and tsa the same step in ints.
                    Dim ts As Integer = cb.sampleI
                    Dim tsa As Integer = ts * d.dat.intspacket

                    Dim start As Integer
                    Dim curidxSav As Integer
                    Dim end1 As Integer
                    Dim nsamp As Integer
                    ' savealll keeps where the previous save ended and is moved to the current end
                    ' here, so the next call writes only newer samples.
                    start = extd.savealll
                    end1 = d.dat.nowintidx
                    extd.savealll = end1
                    ' When start is past the end, the ring has wrapped, and adding maxInts makes
                    ' the span positive: with maxInts 8000, start 7200 and end 800, end1 becomes
                    ' 8800, and intspacket 8 gives 200 samples.
                    If start > end1 Then
                        end1 += d.dat.maxInts
                    End If
                    nsamp = (end1 - start) \ d.dat.intspacket


                    ' Every ts-th sample is written; the read position advances by tsa and returns
                    ' to 0 on reaching maxInts.
                    For curidxSav = 0 To nsamp - 1 Step ts

                        If sp <> "," Then
                            Writer.Write("{0}{1}", curidxSav, sp)
                        End If
                        Writer.Write("{0}", CInt(ti))
                        For chi As Integer = 0 To thisg.numch - 1
                            ' Channel chi is read as the chi-th int after start; frame channels
                            ' are written raw and others through div.
                            If thisg.ch(chi).ext.isframe Then
                                Writer.Write("{0}{1}", sp, d.dat.vals(start + chi))
                            Else
                                Writer.Write("{0}{1}", sp, thisg.ch(chi).ext.div(d.dat.vals(start + chi)))
                            End If
                        Next
                        Writer.WriteLine()

                        start += tsa
                        ti += xscale
                        If start >= d.dat.maxInts Then
                            start = 0
                        End If

                    Next

                Else
                    ' doall = 0 writes one row per pixel column from leftx to rightx, with the
                    ' index counted from leftx.
                    thisg.initLoop()
                    For i As Integer = thisg.leftx To thisg.rightx
                        If sp <> "," Then
                            edit.Add(String.Format("{0}", i - thisg.leftx))
                        End If
                        edit.Add(Convert.ToInt32(ti).ToString)

                        For Each c As graphCh In thisg.ch
                            If c.ext.isframe Then
                                edit.Add(String.Format("{0}", CInt(c.forx(i))))
                            ElseIf c.ext.arrayC > -1 Then
                                ' Array channels read element i - leftx, capped at len \ 4 - 1:
                                ' with len 40, rows beyond the tenth repeat element 9.
                                edit.Add(String.Format("{0}", d.dat.array(c.ext.arrayC).data(Math.Min(i - thisg.leftx, d.dat.array(c.ext.arrayC).len \ 4 - 1))))

                            Else
                                edit.Add(String.Format("{0}", c.forx(i)))
                            End If
                        Next
                        ti += xscale

                        Writer.WriteLine(joinc(edit, sp))

                        edit.Clear()
                    Next
                End If




            End If
            thisg = Nothing
            Writer.Close()
        Catch ex As Exception

            ' On failure the writer is closed and disposed, with any error from Close ignored,
            ' before the error is reported; nothing is rethrown.
            Try
                Writer.Close()
            Catch ex2 As Exception

            End Try
            If Not Writer Is Nothing Then
                Writer.Dispose()
            End If
            extd.errmsg(ex, "Error writing to " & fileName, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Returns graph 0's visible range as tab-separated text: a row index counted from leftx, then
    ''' each channel rounded to three decimals, with 0 where reading a channel throws. Every line
    ''' ends in a tab before its line break.
    ''' </summary>
    Public Shared Function getdata() As String
        Dim eachline As New StringBuilder()
        Dim sp As String = vbTab
        With extd.allgraphs(0)
            .initLoop()
            For rx As Integer = .leftx To .rightx
                eachline.AppendFormat("{0}" & sp, rx - .leftx)

                For Each c As graphCh In .ch

                    Try
                        eachline.AppendFormat("{0}" & sp, CInt(c.forx(rx) * 1000) / 1000)
                    Catch ex As Exception
                        eachline.AppendFormat("{0}" & sp, 0)
                    End Try

                Next
                eachline.AppendLine()
            Next
        End With
        Return eachline.ToString
    End Function


    ''' <summary>
    ''' Type codes as MAT-file level 4 headers store them for little-endian double, single and
    ''' 32-bit integer data; savemat writes only msingle.
    ''' </summary>
    Enum matfmt
        mdouble = 0
        msingle = 10
        minteger = 20
    End Enum


    ''' <summary>
    ''' Writes a level 4 variable header: type code e, d rows, 1 column and no imaginary part, then
    ''' the name length counting its terminator, the name itself and a zero byte. The caller writes
    ''' the d values after it.
    ''' </summary>
    Private Shared Sub abk(ByVal b As IO.BinaryWriter, ByVal c As String, ByVal d As Integer, ByVal e As Integer)
        b.Write(e)
        b.Write(d)
        b.Write(1)
        b.Write(0)
        b.Write(c.Length + 1)
        b.Write(c.ToCharArray)
        b.Write(CByte(0))
    End Sub
    ''' <summary>
    ''' Reads one element of the given type as a Double; openmat uses it only for the scalars t0, dt
    ''' and stopfile. An unknown type code throws, and openmat reports the error.
    ''' </summary>
    Public Shared Function matread(ByVal r As BinaryReader, ByVal fmt As Integer) As Double
        Select Case fmt
            Case matfmt.mdouble
                Return r.ReadDouble
            Case matfmt.msingle
                Return r.ReadSingle
            Case matfmt.minteger
                Return r.ReadInt32
            Case Else
                Throw New Exception("unknown matvar format")
        End Select
    End Function


    ''' <summary>
    ''' Reads the file in two passes. The first checks the variables' headers; the second reads
    ''' each variable into the channel of its name (a scope input's rows at their times t0 + i * dt).
    ''' t0, dt and stopfile are scalars, not channels.
    ''' </summary>
    Public Shared Sub openmat(ByVal fileName As String)
        Dim openw As BinaryReader = Nothing
        Dim iarr() As Integer
        Dim curscale As Double
        Dim curtime As Double
        Dim stopped As Double
        Try
            openw = New BinaryReader(New FileStream(fileName, FileMode.Open, FileAccess.Read))
            ' A live link would write over what is read (opencsv's restartclean stops it too).
            extd.disconnectProp()
            ' iarr holds the five header ints: type, rows, columns, imaginary flag and name
            ' length.
            ReDim iarr(4)
            While openw.BaseStream.Position < openw.BaseStream.Length
                Dim b() As Byte
                ReDim b(20)
                openw.Read(b, 0, 20)
                Buffer.BlockCopy(b, 0, iarr, 0, 20)
                If iarr(2) <> 1 And iarr(3) <> 0 And iarr(4) < 1000 Then
                    Throw New Exception("mat opening only v4")
                End If
                ReDim b(iarr(4) - 1)
                openw.Read(b, 0, iarr(4))
                ' The name takes namlen bytes; the last is the terminator that abk writes, so it
                ' is dropped, and each remaining byte becomes one character.
                Dim ch(iarr(4) - 2) As Char
                For i As Integer = 0 To iarr(4) - 2
                    ch(i) = chrw(b(i))
                Next
                Dim s As String = New String(ch)
                ReDim b(4)

                Select Case s
                    Case "t0"
                        curtime = matread(openw, iarr(0))
                    Case "dt"
                        curscale = matread(openw, iarr(0))
                    Case "stopfile"
                        stopped = matread(openw, iarr(0))
                    Case Else
                        ' Other variables are skipped as rows * 4 bytes, the size of the
                        ' single-precision columns savemat writes.
                        openw.BaseStream.Seek(iarr(1) * 4, SeekOrigin.Current)
                End Select
            End While
            ' The second pass starts from the beginning, so t0 and dt are known whatever order the
            ' variables came in.
            openw.BaseStream.Seek(0, SeekOrigin.Begin)
            Array.Clear(extd.qsdata, 0, extd.qsdata.Length)

            While openw.BaseStream.Position < openw.BaseStream.Length

                Dim b() As Byte
                ReDim b(20)
                openw.Read(b, 0, 20)
                Buffer.BlockCopy(b, 0, iarr, 0, 20)
                ReDim b(iarr(4) - 1)
                openw.Read(b, 0, iarr(4))
                Dim ch(iarr(4) - 2) As Char
                For i As Integer = 0 To iarr(4) - 2
                    ch(i) = chrw(b(i))
                Next
                Dim s As String = New String(ch)
                ReDim b(8)

                Select Case s
                    Case "t0", "dt", "stopfile"
                        ' The scalars are read again only to step past them.
                        matread(openw, iarr(0))
                    Case Else
                        ' Each variable's rows go to the channel of its name, as savemat wrote them.
                        Select Case iarr(0)
                            Case matfmt.msingle
                                Dim c As extch = d.dat.lookup(s, False), rows(iarr(1) - 1) As Single
                                For i As Integer = 1 To iarr(1)
                                    rows(i - 1) = openw.ReadSingle
                                    If c Is Nothing OrElse Not c.isframe Then putv(c, i - 1, rows(i - 1))
                                Next
                                ' A scope input's frame sample takes the row at its own time (rows are t0 + i * dt).
                                If c IsNot Nothing AndAlso c.isframe Then
                                    ' n is the number of frame samples: framesamples if set, else
                                    ' the whole of qsdata, never more than qsdata's length. ts is
                                    ' the time between frame samples.
                                    Dim n As Integer = Math.Min(If(d.cfg.framesamples > 0, d.cfg.framesamples, extd.qsdata.Length), extd.qsdata.Length)
                                    Dim ts As Double = If(extd.timeFrame > 0, extd.timeFrame / n, curscale)
                                    For k As Integer = 0 To n - 1
                                        ' Row for frame sample k: with t0 0, dt 0.002 and ts
                                        ' 0.001, sample 5 takes CInt(2.5), which is row 2 under
                                        ' the round-half-to-even rule of CInt. Samples before t0
                                        ' or past the last row stay zero.
                                        Dim r As Integer = CInt((k * ts - curtime) / curscale)
                                        If r >= 0 AndAlso r < rows.Length Then putv(c, k, rows(r))
                                    Next
                                End If
                        End Select

                        ' This is set for each variable, so the last one read fixes the loaded
                        ' length.
                        d.dat.nowintidx = iarr(1) * d.dat.intspacket
                End Select
            End While

            openw.Close()
        Catch ex As Exception
            If Not openw Is Nothing Then
                openw.Close()
            End If
            extd.errmsg(ex, "Error writing to " & fileName, String.Empty)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes a level 4 file of single-precision column vectors: the scalars t0, dt and stopfile,
    ''' then one variable per channel under the name openmat will look up.
    ''' </summary>
    Public Shared Sub savemat(ByVal fileName As String, ByVal doall As Integer)

        Dim writer As BinaryWriter = Nothing
        Dim curi As Integer
        Dim curscale As Single
        Dim h As Integer
        Try
            writer = New BinaryWriter(New FileStream(fileName, FileMode.Create))

            ' doall = 1 writes the ring from its start up to nowintidx; any other value writes
            ' graph 0's visible columns.
            If doall = 1 Then
                curscale = 0
                abk(writer, "t0", 1, matfmt.msingle)
                writer.Write(curscale)
                curscale = extd.timeSample
                abk(writer, "dt", 1, matfmt.msingle)
                writer.Write(curscale)
                curscale = extd.timeSample * d.dat.nowintidx
                abk(writer, "stopfile", 1, matfmt.msingle)
                writer.Write(curscale)
                ' With nowintidx 800 and intspacket 8, tlen is 101 rows.
                Dim tlen As Integer = d.dat.nowintidx \ d.dat.intspacket + 1
                With d.dat
                    For i As Integer = 0 To .numCh - 1
                        abk(writer, .ch(i).name, tlen, matfmt.msingle)
                        h = i
                        ' Channel i's rows are taken from vals(i) with stride numCh and divided by
                        ' 1000: with numCh 3, channel 1 reads vals(1), vals(4) and vals(7).
                        For j As Integer = 1 To tlen
                            curscale = d.dat.vals(h) / 1000
                            writer.Write(curscale)
                            h += .numCh
                        Next
                    Next
                End With

            Else
                With extd.allgraphs(0)
                    .initLoop()
                    ' xl gives the row count; dt is the time per pixel, and the rows start at
                    ' leftx.
                    curi = .xl
                    curscale = 0
                    abk(writer, "t0", 1, matfmt.msingle)
                    writer.Write(curscale)
                    curscale = .timePixel
                    abk(writer, "dt", 1, matfmt.msingle)
                    writer.Write(curscale)
                    curscale = .timePixel * curi
                    abk(writer, "stopfile", 1, matfmt.msingle)
                    writer.Write(curscale)

                    For i As Integer = 0 To .numch - 1
                        abk(writer, .ch(i).ext.name, curi, matfmt.msingle)
                        For j As Integer = 1 To curi
                            writer.Write(CSng(.ch(i).forx(.leftx + j - 1)))
                        Next
                    Next
                End With
            End If
            writer.Close()
        Catch ex As Exception
            If Not writer Is Nothing Then
                writer.Close()
            End If
            extd.errmsg(ex, "Error writing to " & fileName, String.Empty)
        End Try
    End Sub


End Class
