' Runs a background video worker that reads mode descriptions from a native library, opens a
' capture source (camera device, file or an in-memory frame) and feeds each frame, with values
' from the input channels, to native processing, then sends the results to output channels. The
' constructor starts ofunc on its own thread, and dothis lets the host abort, pause or reset it.
' ofunc parses every mode string through getcfg into cfg, then loops: getsource opens a source,
' res4vp starts the current cvmode, and an inner loop fetches frames and calls cv4vpProcess. The
' public flags samesrc, samecfg, lchs, cvmode and source are shared between the host and the
' worker, and the inner loops run only while samecfg and samesrc stay True. The shared doframe
' family decodes extd.tv bytes into a propImage for the "<memory>" source.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System.Threading
Imports vpwidget.globals

Partial Public Class OpenCVBgnd
    Implements vpwidget.ExtData.doer
    ''' <summary>Key of the running video worker in extd.obj.</summary>
    Public Const typeObj As String = "opencv"

    Public loaded As videoGUI
    Public mxbx As Integer
    Public mxby As Integer
    ''' <summary>
    ''' Six input values (indices 0 to 5), pinned in ofunc and passed to cv4vpProcess; the entries
    ''' of inch fill it in order before each call.
    ''' </summary>
    Public inV(5) As Integer
    ''' <summary>
    ''' Six output values, pinned and filled by cv4vpProcess; outV(i) is sent to lch(i), and in mode
    ''' 0 outV(0) is overwritten with inV(0).
    ''' </summary>
    Public outV(5) As Integer
    ''' <summary>
    ''' Text of the last result recorded by haserror; getsource tests it against "cleared error" to
    ''' decide whether a file opened.
    ''' </summary>
    Public status As String
    ''' <summary>
    ''' One ctrlList row per mode string, appended by getcfg in the order the native library lists
    ''' the modes.
    ''' </summary>
    Public ctrll As New List(Of List(Of ctrlList))
    Public cfgLayout() As String
    ''' <summary>
    ''' Parameter values per mode, sorted by position; cvmode selects the row that res4vp hands to
    ''' cv4vpInit.
    ''' </summary>
    Public cfg()() As String
    Public cvmode As Integer
    Public cvmax As Integer
    ''' <summary>
    ''' When False, frames are still processed but outV is not sent to the output channels.
    ''' </summary>
    Public lchs As Boolean
    ''' <summary>
    ''' The worker keeps the current capture open while this stays True; clearing it makes ofunc
    ''' release the capture and call getsource again.
    ''' </summary>
    Public samesrc As Boolean
    Public samecfg As Boolean

    ''' <summary>
    ''' Frame buffer for the "&lt;memory&gt;" source; doframe fills it and its pointer is passed to
    ''' the native side as ars.
    ''' </summary>
    Public propF As New propImage
    Public source As String
    ''' <summary>
    ''' Native capture handle. Zero means failure, 1 marks the "&lt;memory&gt;" source (frames come
    ''' from doframe), and 2 means a single cv4vpProcess call followed by idle waiting.
    ''' </summary>
    Public capture As IntPtr
    Public dp As IplImage
    Public licensed As Boolean

    ''' <summary>
    ''' Output image pointer set by cv4vpInit; zero is treated as a failed init, and otherwise dp is
    ''' read from it.
    ''' </summary>
    Private arq As IntPtr = IntPtr.Zero
    Public lch As List(Of vpwidget.extch) = New List(Of vpwidget.extch)
    Public inch As List(Of vpwidget.extch) = New List(Of vpwidget.extch)
    Public t As Thread
    ''' <summary>
    ''' Processing handle returned by cv4vpInit and released with cv4vpDispose at the end of each
    ''' configuration loop.
    ''' </summary>
    Private arr As IntPtr
    Private ars As IntPtr

    ''' <summary>
    ''' Clears the shared state before the worker starts. The thread is a background thread, so it
    ''' does not keep the process alive, and it runs below normal priority so the UI stays
    ''' responsive.
    ''' </summary>
    Public Sub New(ByVal lic As Boolean)
        Tracer("In OpenCV thread", 0)
        reset()
        t = New Thread(AddressOf ofunc)
        t.Priority = ThreadPriority.BelowNormal
        t.IsBackground = True
        t.Start()
        licensed = lic
    End Sub

    ''' <summary>
    ''' Host commands: 0 aborts the worker and waits up to 500 ms for it, 1 stops sending outputs, 2
    ''' resets source, mode and channels. Any other value is ignored, and 0 is always returned.
    ''' </summary>
    Public Function dothis(ByVal x As Integer, Optional ByVal y As Object = Nothing) As Integer Implements vpwidget.ExtData.doer.dothis
        Select Case x
            Case 0
                t.Abort()
                t.Join(500)
            Case 1
                pause()
            Case 2
                reset()
        End Select
        Return 0
    End Function

    Public Sub nodisplay()
    End Sub

    ''' <summary>
    ''' Records the exception text in status and then sleeps for 2 s, which throttles how fast
    ''' failing native calls are retried on the worker thread.
    ''' </summary>
    Private Sub haserror(ByVal a As String, ByVal b As Exception)
        status = "Exception while '" & a & "," & b.Message
        Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' Zero from a native call means success. A non-zero result is read as a pointer to an ANSI
    ''' message, which goes into status, followed by the same 2 s pause.
    ''' </summary>
    Private Sub haserror(ByVal a As String, ByVal b As Integer)
        If b = 0 Then
            status = "cleared error"
            Return
        End If
        status = "Non-zero (" & a & "," & Marshal.PtrToStringAnsi(CType(b, IntPtr))
        Thread.Sleep(2000)
    End Sub

    ''' <summary>
    ''' Parses one mode string. The text up to the first comma is dropped, and the rest is split on
    ''' ';' into items whose comma fields are kind, name, value, position and an optional fifth
    ''' field. Values are collected in a SortedList keyed by position, so a repeated position makes
    ''' Add throw. For example, "label,t,a b,0 1;slider,s,10 20,2" returns {"a","b","10"}.
    ''' </summary>
    Private Function getcfg(ByVal a As String) As String()
        Dim tmp3() As String = Nothing
        Dim item As String = Nothing
        a = a.Substring(a.IndexOf(",") + 1)
        Dim rl As New SortedList(Of Integer, String)
        Dim rit As New List(Of ctrlList)
        For Each item In a.Split(";"c)
            tmp3 = item.Split(","c)
            Select Case tmp3(0)
                Case "label"
                    Dim cnt As Integer = 0
                    ' A label's field 2 and field 3 are space-separated lists paired by index, so
                    ' each word is stored at its own position.
                    Dim things() As String = tmp3(2).Split()
                    For Each it As String In tmp3(3).Split()
                        rl.Add(vali(it), things(cnt))
                        cnt += 1
                    Next
                Case "radio"
                    ' A leading "/" marks the value as a string, which res4vp passes as a pinned
                    ' pointer rather than a number.
                    If tmp3(2)(0) = "/" Then
                        rl.Add(vali(tmp3(3)), "/" & extd.plugindir & tmp3(2))
                    Else
                        rl.Add(vali(tmp3(3)), "/" & tmp3(2))
                    End If
                Case "slider"
                    rl.Add(vali(tmp3(3)), tmp3(2).Split()(0))
                Case "checkbox"
                    ' A checkbox contributes no value, only a control row; padding to four fields
                    ' keeps the ctrlList constructor from reading past the array.
                    If tmp3.Length < 4 Then ReDim Preserve tmp3(3)
                Case Else
                    Continue For
            End Select
            If tmp3.Length = 5 Then rit.Add(New ctrlList(tmp3(0), tmp3(1), tmp3(2), tmp3(3), tmp3(4))) Else rit.Add(New ctrlList(tmp3(0), tmp3(1), tmp3(2), tmp3(3), String.Empty))
        Next
        ctrll.Add(rit)
        ' With no collected values, the bound is -1, which yields an empty array.
        Dim fitem(rl.Count - 1) As String
        rl.Values.CopyTo(fitem, 0)
        Return fitem
    End Function

    ''' <summary>
    ''' Turns cfg(cvmode) into an Int32 array for cv4vpInit. Plain entries go through vali, while
    ''' "/"-prefixed entries become pinned ASCII strings whose addresses are stored as 32-bit
    ''' integers. The pins must outlive the native call, so all handles are freed only after init
    ''' returns. Init is tried twice; if arq is still zero, it throws with the last status text.
    ''' </summary>
    Private Sub res4vp()
        Dim ain() As Integer
        Dim newcfg As String
        Dim ascii As New ASCIIEncoding
        cvmax = cfg.Length - 1
        Dim tohost As Integer
        Dim fmax As Integer = cfg(cvmode).Length - 1
        ReDim ain(fmax)
        Dim hdlr As New List(Of GCHandle)
        For tohost = 0 To fmax
            Dim item As String = cfg(cvmode)(tohost)
            If item(0) = "/" Then
                ' chr(0) is appended before encoding so the native side finds the end of the
                ' string.
                Dim s As String = item.Substring(1) & vpwidget.globals.chr(0)
                If item(1) = "/" Then s = extd.plugindir & item.Substring(1) & vpwidget.globals.chr(0)
                hdlr.Add(GCHandle.Alloc(ascii.GetBytes(s), GCHandleType.Pinned))
                ain(tohost) = CType(hdlr(hdlr.Count - 1).AddrOfPinnedObject(), Int32)
            Else
                ain(tohost) = vali(item)
            End If
        Next
        ' The value array is pinned last, so hdlr(hdlr.Count - 1) is its handle in both init
        ' calls.
        hdlr.Add(GCHandle.Alloc(ain, GCHandleType.Pinned))
        newcfg = "cv4vpInit(mode: " & cvmode
        Try
            haserror(newcfg, cv4vpInit(cvmode, hdlr(hdlr.Count - 1).AddrOfPinnedObject, arr, arq, ars))
        Catch ex As Exception
            haserror(newcfg, ex)
        End Try
        If arq = IntPtr.Zero Then
            Try
                haserror(newcfg, cv4vpInit(cvmode, hdlr(hdlr.Count - 1).AddrOfPinnedObject, arr, arq, ars))
            Catch ex2 As Exception
                haserror(newcfg, ex2)
            End Try
            If arq = IntPtr.Zero Then
                Throw New Exception("Cv4vp init failure " & status)
            End If
        End If
        For Each ahd As GCHandle In hdlr
            ahd.Free()
        Next
    End Sub

    Public Sub pause()
        lchs = False
    End Sub

    ''' <summary>
    ''' Sets samesrc to False, so a running inner loop ends and the worker reopens a source. The
    ''' empty source makes getsource fall back to its default path.
    ''' </summary>
    Public Sub reset()
        source = String.Empty
        cvmode = 0
        lchs = True
        samesrc = False
        lch.Clear()
        inch.Clear()
    End Sub

    ''' <summary>
    ''' Opens the source named by source and returns True on success. ofunc calls it until it
    ''' succeeds, and each failing native call pauses for 2 s inside haserror.
    ''' </summary>
    Private Function getsource() As Boolean
        Try
            Dim newsrc As String
            If source = String.Empty Then source = "/home/other/sidar.mpeg"
            If source.StartsWith("/dev/video") Then
                Try
                    Dim i As Integer = 0
                    ' Any text after "/dev/video" is the camera index, so "/dev/video1" gives 1
                    ' and "/dev/video" gives 0.
                    If source.Length > 10 Then i = vali(source.Substring(10))
                    newsrc = "CvCapture = cv4vpCaptureCamera(source: " & source
                    Try
                        haserror(newsrc, cv4vpCaptureCamera(capture, ars, i))
                    Catch ex As Exception
                        haserror(newsrc, ex)
                    End Try
                    If CType(capture, Integer) = 0 Then Throw New Exception("Video source failure " & source)
                    Return True
                Catch ex As Exception
                    Try
                        cv4vpCaptureRelease(capture)
                    Catch
                    End Try
                    source = String.Empty
                    Return False
                End Try
            End If
            ' The in-memory source needs no native capture; the marker value 1 tells ofunc to fill
            ' propF with doframe.
            If source = "<memory>" Then
                capture = CType(1, IntPtr)
                ars = propF.intptr()
                Return True
            End If
            Dim ascii As New ASCIIEncoding
            Dim newfile As String = source
            Dim s1 As String = newfile
            ' source stays empty until the file opens, so a failed attempt falls back to the
            ' default path on the next call.
            source = String.Empty
            ' A leading "/" makes the path relative to the plugin directory.
            If newfile(0) = "/" Then newfile = extd.plugindir & newfile
            If IO.File.Exists(newfile) Then
                newfile = newfile & vpwidget.globals.chr(0)
                Dim myhandle As GCHandle = GCHandle.Alloc(ascii.GetBytes(newfile), GCHandleType.Pinned)
                newsrc = "CvCapture = cv4vpCaptureFile(source: " & source
                Try
                    haserror(newsrc, cv4vpCaptureFile(capture, ars, myhandle.AddrOfPinnedObject))
                Catch ex As Exception
                    haserror(newsrc, ex)
                End Try
                ' The native call reports success only through haserror setting "cleared error",
                ' so any other status discards the handle.
                If status <> "cleared error" Then capture = IntPtr.Zero
                myhandle.Free()
                propF.width = 240
                propF.height = 200
                If capture <> IntPtr.Zero Then
                    source = s1
                    Return True
                End If
            End If
        Catch ex As Exception
            extd.errmsg(ex, "bad capture source in OpenCVBgnd: " & source, String.Empty)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Chooses a decoder from extd.tv.extra. An empty buffer sets width to 0 so consumers see no
    ''' frame. Values outside 1 to 10 leave pf untouched, and decoder exceptions are swallowed so
    ''' the worker loop keeps running.
    ''' </summary>
    Public Shared Sub doframe(ByVal pf As propImage)
        If extd.tv.len = 0 Then
            pf.width = 0
            Return
        End If
        Try
            Select Case extd.tv.extra
                Case 1, 2
                    doHiFrame(pf)
                Case 3
                    do4LoFrame(pf)
                Case 4, 5, 6
                    doLoFrame(pf)
                Case 7
                    dokyeFrame(pf, True)
                Case 8
                    dokyeFrame(pf, False)
                Case 9
                    doHSVFrame(pf, 8)
                Case 10
                    doHSVFrame(pf, 12)
            End Select
        Catch ex As Exception
            Dim myerr As Exception = ex
            myerr = myerr
        End Try
    End Sub

    ''' <summary>
    ''' Worker body. It pins inV and outV for the thread's lifetime, reads and parses the mode list,
    ''' then runs an outer loop per source, a middle loop per configuration and an inner loop per
    ''' frame until extd.running turns False.
    ''' </summary>
    Private Sub ofunc()
        Dim lastWasError As Boolean
        Dim cfgl As New List(Of String)
        samecfg = True
        samesrc = True
        Dim inH, outH As GCHandle
        Dim GetS As String
        Dim scnt As Integer

        inH = GCHandle.Alloc(inV, GCHandleType.Pinned)
        outH = GCHandle.Alloc(outV, GCHandleType.Pinned)
        Tracer("In OpenCV thread", 0)
        ' In mono mode, only the frame decoding runs, every 60 ms, and no native library is used.
        If extd.mono Then
            While extd.running
                doframe(propF)
                Thread.Sleep(60)
            End While
            Return
        End If
        Dim cfgptr, cfgpo As IntPtr
        Try
            ' The library returns a list of string pointers ending in a null pointer. Each step
            ' advances 4 bytes, and up to 100 entries are read; a 101st non-null entry throws and
            ' ends the thread.
            cfgptr = cv4vpGetCfg()
            cfgpo = CType(Marshal.PtrToStructure(cfgptr, GetType(IntPtr)), IntPtr)
            scnt = 0
            Do
                cfgpo = CType(Marshal.PtrToStructure(cfgptr, GetType(IntPtr)), IntPtr)
                If CType(cfgpo, Integer) = 0 Then Exit Do
                GetS = Marshal.PtrToStringAnsi(cfgpo)
                cfgl.Add(GetS)
                cfgptr = CType(CType(cfgptr, Integer) + 4, IntPtr)
                If scnt = 100 Then Throw New Exception("Too much info")
                scnt += 1
            Loop Until scnt > 100
        Catch ex As Exception
            extd.errmsg(ex, "Error in OpenCV thread", String.Empty)
            Return
        End Try
        cfgLayout = cfgl.ToArray
        ' cfg rows follow cfgLayout order, so a cvmode value is an index into the native mode
        ' list.
        ReDim cfg(cfgLayout.Length - 1)
        Dim cntr As Integer = 0
        For Each GetS In cfgLayout
            cfg(cntr) = getcfg(GetS)
            cntr += 1
        Next

        While extd.running
            Try
                samesrc = True
                Tracer("Top of an 'opencv' capture loop: " & source, 0)
                While Not getsource()
                End While
                Tracer("After getting a source", 0)
                ' Each pass starts native processing for the current cvmode. Changing the mode
                ' requires clearing samecfg so this loop comes around again.
                While samesrc
                    Try
                        samecfg = True
                        Tracer("Top of a configuration loop for cvmode: " & cvmode & " opened - " & source, 0)
                        res4vp()
                        If Not arq = IntPtr.Zero Then
                            dp = CType(Marshal.PtrToStructure(arq, GetType(IplImage)), IplImage)
                        Else
                            Throw New Exception("Received NULL from cv4vp")
                        End If
                        ' For capture 2, processing runs once, then the thread idles until the
                        ' configuration or source changes. samesrc is then forced False so the
                        ' source is reopened.
                        If CType(capture, Integer) = 2 Then
                            Tracer(String.Format("@cv4vpProcess(0x{0}, 0x{1}, input = 0x{2}, outptr = 0x{3})", arr, ars, inH.AddrOfPinnedObject, outH.AddrOfPinnedObject), 0)
                            GetS = "Cv4vp process"
                            Try
                                haserror(GetS, cv4vpProcess(arr, ars, inH.AddrOfPinnedObject, outH.AddrOfPinnedObject))
                            Catch ex As Exception
                                haserror(GetS, ex)
                            End Try
                            While samecfg And samesrc
                                Thread.Sleep(60)
                            End While
                            samesrc = False
                        Else
                            While samecfg And samesrc
                                ' File and camera sources advance with cv4vpNext, while the memory
                                ' source is refilled by doframe.
                                If CType(capture, Integer) <> 1 Then
                                    GetS = "Cv4vp next frame"
                                    Try
                                        haserror(GetS, cv4vpNext(ars, capture))
                                    Catch ex As Exception
                                        haserror(GetS, ex)
                                    End Try
                                    propF.width = 240
                                    propF.height = 200
                                    propF.hascol = True
                                    propF.hashsv = False
                                Else
                                    doframe(propF)
                                End If
                                Dim at As Integer = 0
                                For Each lchi As vpwidget.extch In inch
                                    inV(at) = lchi.getint
                                    at += 1
                                Next
                                GetS = "Cv4vp process"
                                Try
                                    haserror(GetS, cv4vpProcess(arr, ars, inH.AddrOfPinnedObject, outH.AddrOfPinnedObject))
                                Catch ex As Exception
                                    haserror(GetS, ex)
                                End Try
                                at = 0
                                ' Mode 0 passes the first input straight through to the first
                                ' output.
                                If cvmode = 0 Then outV(0) = inV(0)
                                If lchs Then
                                    For Each op As vpwidget.extch In lch
                                        extd.send(op.addr, outV(at), True)
                                        at += 1
                                    Next
                                End If
                                Thread.Sleep(60)
                            End While
                        End If
                    Catch ex As Exception
                        ' Wraps the failure so the outer handler releases the capture and asks the
                        ' user whether to continue.
                        Throw New vpex("Error in capture loop", ex, "Failure while setting configuration - ")
                    Finally
                        ' Runs after every configuration pass, successful or not, so the next
                        ' res4vp starts with a fresh native handle.
                        dp.width = 0
                        cv4vpDispose(arr)
                    End Try
                End While
                cv4vpCaptureRelease(capture)
            Catch ex As Exception
                Try
                    cv4vpCaptureRelease(capture)
                Catch ex2 As Exception
                End Try
                If Not lastWasError AndAlso extd.running Then
                    If extd.errmsg(ex, "Error in OpenCV thread", String.Empty) Then Exit While
                    If MessageBox.Show(Globals.mf, "Unrecoverable error while displaying" & vbCrLf & "Attempt to continue to load video?", "Continue OpenCV?", MessageBoxButtons.YesNo) = DialogResult.No Then Exit While
                End If
                lastWasError = False
            End Try
        End While
        ' Pins are released only after the outer loop ends, because cv4vpProcess uses their
        ' addresses on every frame.
        inH.Free()
        outH.Free()
        propF.free()
    End Sub

    ''' <summary>
    ''' Lookup from a 4-bit sample returned by get4bit to the grey level written into the image.
    ''' </summary>
    Public Shared picv(16) As Byte

    ''' <summary>
    ''' Decodes 240x200 4-bit grey samples into the row cells and into id. pp starts at 0 and is not
    ''' reset per row, so each row takes 720 bytes (240 x 3) in id.
    ''' </summary>
    Public Shared Sub doHiFrame(ByVal propf As propImage)
        Dim q, p, pp As Integer
        Dim pix As Byte

        With propf
            .width = 240
            .height = 200
            .hascol = False
            .hashsv = False
            p = 0
            For q = 0 To 199
                For qq As Integer = 0 To 239
                    pix = picv(extd.tv.get4bit(p))
                    .rowd(q).cold(qq).r = pix
                    .id(pp) = pix
                    .id(pp + 1) = pix
                    .id(pp + 2) = pix
                    p += 1
                    pp += 3
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Decodes a 120x100 grey frame. Each row starts at q*&amp;H2D0 (720) in id, so row 2 starts at
    ''' 1440 and uses its first 360 bytes.
    ''' </summary>
    Public Shared Sub doLoFrame(ByVal propf As propImage)
        Dim q, p, pp As Integer
        Dim pix As Byte

        With propf
            .width = 120
            .height = 100
            .hascol = False
            .hashsv = False
            p = 0
            For q = 0 To 99
                pp = q * &H2D0
                For qq As Integer = 0 To 119
                    pix = picv(extd.tv.get4bit(p))
                    .rowd(q).cold(qq).r = pix

                    .id(pp) = pix
                    .id(pp + 1) = pix
                    .id(pp + 2) = pix
                    pp += 3
                    p += 1
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Decodes a colour frame row by row. Bytes start at r*140+46, where the first two bytes less
    ''' 90 form the row reference (bi, bq). Luminance comes from 4-bit samples starting at r*280,
    ''' times 8, giving 0 to 120. Chroma bytes alternate by the parity of c between e2 and e1, each
    ''' taken as the wrapped difference from the previous byte of that parity, minus 45. I0, I1, e1
    ''' and e2 carry over between rows, so p0 reflects the previous row's last sample.
    ''' </summary>
    Public Shared Sub doHSVFrame(ByVal propf As propImage, ByVal bw As Integer)
        Dim I0, I1, e1, e2 As Integer
        Dim qv As Byte
        Dim c, pp, cb, iv, qo As Integer
        Dim p0, p1, t1 As Double
        Dim r, yp As Integer
        Dim bi, bq As Integer

        With propf
            .width = 90
            .height = 119
            .hascol = True
            .hashsv = True
            For r = 0 To 119
                pp = r * 720
                c = r * 140 + 46
                yp = r * 280
                bi = vpwidget.globals.extd.tv.getbyte(c) - 90
                bq = vpwidget.globals.extd.tv.getbyte(c + 1) - 90
                c += 2
                .rowd(r).bi = bi
                .rowd(r).bq = bq
                p0 = Math.Atan2(e1, e2)
                For rb As Integer = 0 To 91 Step 1
                    qv = CByte(vpwidget.globals.extd.tv.get4bit(yp) * 8)
                    yp += 1
                    cb = vpwidget.globals.extd.tv.getbyte(c)
                    If c Mod 2 = 0 Then
                        e2 = ((cb - I1) And &HFF) - 45
                        I1 = cb
                    Else
                        e1 = ((cb - I0) And &HFF) - 45
                        I0 = cb
                    End If
                    c += 1
                    p1 = (Math.Atan2(e1, e2))
                    .rowd(r).cold(rb).ci = e1
                    .rowd(r).cold(rb).cq = e2
                    ' Rotates the chroma by the row reference, doubles it, clamps it to ±152 and
                    ' ±134, then scales it by sqrt(luma)/32; for qv=64, t1=8/32=0.25.
                    iv = (e1 * bq - e2 * bi) * 2
                    qo = (-e2 * bq - e1 * bi) * 2
                    .rowd(r).cold(rb).i = iv
                    .rowd(r).cold(rb).q = qo
                    iv = inrange(iv, -152, 152)
                    qo = inrange(qo, -134, 134)
                    t1 = Math.Sqrt(CType(qv, Double)) / 32.0
                    iv = CType(iv * t1, Integer)
                    qo = CType(qo * t1, Integer)

                    .rowd(r).cold(rb).l = qv
                    ' Phase change of this sample from the row start, in degrees.
                    .rowd(r).cold(rb).pd = CType(((p1 - p0) * 180 / Math.PI), Integer)
                    ' YIQ-to-RGB conversion, clamped to 0 to 255. id receives the bytes in blue,
                    ' green, red order.
                    .rowd(r).cold(rb).r = CType(inrange(CType(qv + 0.956 * iv + 0.62 * qo, Integer), 0, 255), Byte)
                    .rowd(r).cold(rb).g = CType(inrange(CType(qv - 0.272 * iv - 0.647 * qo, Integer), 0, 255), Byte)
                    .rowd(r).cold(rb).b = CType(inrange(CType(qv - 1.107 * iv + 1.705 * qo, Integer), 0, 255), Byte)
                    propf.id(pp + 2) = .rowd(r).cold(rb).r
                    propf.id(pp + 1) = .rowd(r).cold(rb).g
                    propf.id(pp) = .rowd(r).cold(rb).b
                    pp = pp + 3
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Performs the same per-row decoding as doHSVFrame, step for step; doframe calls only
    ''' doHSVFrame.
    ''' </summary>
    Public Shared Sub doHSVFrame2(ByVal propf As propImage, ByVal bw As Integer)
        Dim I0, I1, e1, e2 As Integer
        Dim qv As Byte
        Dim c, pp, cb, iv, qo As Integer
        Dim p0, p1, t1 As Double
        Dim r, yp As Integer
        Dim bi, bq As Integer

        With propf
            .width = 90
            .height = 119
            .hascol = True
            .hashsv = True

            For r = 0 To 119
                pp = r * 720
                c = r * 140 + 46
                yp = r * 280
                bi = vpwidget.globals.extd.tv.getbyte(c) - 90
                bq = vpwidget.globals.extd.tv.getbyte(c + 1) - 90
                c += 2
                .rowd(r).bi = bi
                .rowd(r).bq = bq
                p0 = Math.Atan2(e1, e2)
                For rb As Integer = 0 To 91 Step 1
                    qv = CByte(vpwidget.globals.extd.tv.get4bit(yp) * 8)
                    yp += 1
                    cb = vpwidget.globals.extd.tv.getbyte(c)
                    If (c Mod 2 = 0) Then
                        e2 = ((cb - I1) And &HFF) - 45
                        I1 = cb
                    Else
                        e1 = ((cb - I0) And &HFF) - 45
                        I0 = cb
                    End If
                    c += 1
                    p1 = (Math.Atan2(e1, e2))
                    .rowd(r).cold(rb).ci = e1
                    .rowd(r).cold(rb).cq = e2
                    iv = (e1 * bq - e2 * bi) * 2
                    qo = (-e2 * bq - e1 * bi) * 2
                    .rowd(r).cold(rb).i = iv
                    .rowd(r).cold(rb).q = qo
                    iv = inrange(iv, -152, 152)
                    qo = inrange(qo, -134, 134)
                    t1 = Math.Sqrt(CType(qv, Double)) / 32.0
                    iv = CType(iv * t1, Integer)
                    qo = CType(qo * t1, Integer)
                    .rowd(r).cold(rb).l = qv
                    .rowd(r).cold(rb).pd = CType(((p1 - p0) * 180 / Math.PI), Integer)
                    .rowd(r).cold(rb).r = CType(inrange(CType(qv + 0.956 * iv + 0.62 * qo, Integer), 0, 255), Byte)
                    .rowd(r).cold(rb).g = CType(inrange(CType(qv - 0.272 * iv - 0.647 * qo, Integer), 0, 255), Byte)
                    .rowd(r).cold(rb).b = CType(inrange(CType(qv - 1.107 * iv + 1.705 * qo, Integer), 0, 255), Byte)
                    propf.id(pp + 2) = .rowd(r).cold(rb).r
                    propf.id(pp + 1) = .rowd(r).cold(rb).g
                    propf.id(pp) = .rowd(r).cold(rb).b
                    pp = pp + 3
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Decodes 160x120 pixels, one byte each. In colour mode, the top three bit pairs give red,
    ''' green and blue, each scaled by 85 to 0, 85, 170 or 255; for example, &amp;HE4 gives 255,
    ''' 170, 85. Otherwise the byte is used as grey.
    ''' </summary>
    Public Shared Sub dokyeFrame(ByVal propf As propImage, ByVal col As Boolean)
        Dim c, q, qq, p As Integer
        Dim b As Byte
        Dim i As Integer = 0

        With propf
            .width = 160
            .height = 120
            .hascol = col
            .hashsv = False
            For p = 0 To 119
                ' The next row's start is fixed at 720 bytes after this row's start, so rows use
                ' 480 of 720 bytes in id.
                q = c + &H2D0
                For qq = 0 To 159
                    b = vpwidget.globals.extd.tv.getbyte(i)
                    If col Then
                        .rowd(p).cold(qq).r = CType(CType((b >> 6), Byte) * 85, Byte)
                        .rowd(p).cold(qq).g = CType((CType((b >> 4), Byte) And 3) * 85, Byte)
                        .rowd(p).cold(qq).b = CType((CType((b >> 2), Byte) And 3) * 85, Byte)
                        propf.id(c + 2) = .rowd(p).cold(qq).r
                        propf.id(c + 1) = .rowd(p).cold(qq).g
                        propf.id(c) = .rowd(p).cold(qq).b
                    Else
                        propf.id(c + 2) = b
                        propf.id(c + 1) = b
                        propf.id(c) = b
                    End If
                    c = c + 3
                    i = i + 1
                Next
                c = q
            Next
        End With
    End Sub

    ''' <summary>
    ''' Starts processing for one mode from the pinned value array, returning the processing handle
    ''' and output image. The Int32 result is read by haserror.
    ''' </summary>
    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpInit")> _
    Public Shared Function cv4vpInit(ByVal mode As Int32, ByVal cfg As IntPtr, ByRef cvD As IntPtr, ByRef output As IntPtr, ByVal frame As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' Processes the current frame, reading the pinned input array and writing the pinned output
    ''' array.
    ''' </summary>
    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpProcess")> _
    Public Shared Function cv4vpProcess(ByVal cvD As IntPtr, ByVal frame As IntPtr, ByVal inPtr As IntPtr, ByVal outptr As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' Advances the capture to its next frame; frame is passed by reference and may be replaced.
    ''' </summary>
    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpNext")> _
    Public Shared Function cv4vpNext(ByRef frame As IntPtr, ByVal capture As IntPtr) As Int32
    End Function

    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpDispose")> _
    Public Shared Function cv4vpDispose(ByVal cvD As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' Opens a camera by index, returning the capture handle and frame pointer.
    ''' </summary>
    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpCaptureCamera")> _
    Public Shared Function cv4vpCaptureCamera(ByRef capture As IntPtr, ByRef frame As IntPtr, ByVal cam As Integer) As Int32
    End Function

    ''' <summary>
    ''' Opens a file given as a pointer to an ANSI string ending in chr(0).
    ''' </summary>
    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpCaptureFile")> _
    Public Shared Function cv4vpCaptureFile(ByRef capture As IntPtr, ByRef frame As IntPtr, ByVal file As IntPtr) As Int32
    End Function

    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpCaptureRelease")> _
    Public Shared Function cv4vpCaptureRelease(ByVal capture As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Returns the address of the list of mode-string pointers that ofunc reads until it reaches a
    ''' null pointer.
    ''' </summary>
    <DllImport("vpopencv.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi, EntryPoint:="cv4vpGetCfg")> _
    Public Shared Function cv4vpGetCfg() As IntPtr
    End Function

End Class
