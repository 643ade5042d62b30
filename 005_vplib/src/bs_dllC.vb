' Wraps a native tokenizer library and a serial port to compile source text and download the
' result to a microcontroller. compile copies the source to unmanaged memory and passes it, with
' the shared TModuleRec record, to the library's Compile entry, trying tokenizer.dll first and
' tokenizer.so when that call throws. On failure it turns the error offset into a row, a column
' and nearby source lines. reset then autobauds and runs a byte-and-reply handshake through
' writeb. load streams PacketBuffer from the same record in 18-byte packets, so compile must have
' filled rec on this instance before load sends anything meaningful.
Imports System.Threading
Imports vpwidget
Imports System.Text
Imports System.Runtime.InteropServices
Public Class bs_dllC
    Friend Structure PortRec
        Dim Handle As IntPtr
        Dim Name As String
        Dim Description As String
        Dim Buffer As IntPtr
        Dim Port As IO.Ports.SerialPort
        Dim Baud As Integer
    End Structure
    ''support modules
    <StructLayout(LayoutKind.Sequential, Pack:=4)>
    Public Structure TModuleRec
        ''' <summary>
        ''' Fields are laid out in sequence with 4-byte packing to match the native record, so
        ''' adding, removing or reordering fields, or changing any SizeConst, shifts every later
        ''' offset; TestRecAlignment is the native check of that layout.
        ''' </summary>
        Public Succeeded As Byte ' Compile success/failure flag '
        Public ErrorMsg As IntPtr ' Compiler-generated error message '
        Public DebugFlag As Byte ' Compile in Debug-Mode? (0 = false, 1 = true) '
        Public TargetModule As Byte ' Identifies which compiler is used (2 = Bs2) '
        Public TargetStart As Integer ' Where to start searching for Directive or Code '
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)>
        Public ProjectFiles() As IntPtr ' Pointers to each project file within memory '
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)>
        Public ProjectFilesStart() As IntPtr ' Where to start reading each project file '
        Public Port As IntPtr 'Port to access when running in Debug-Mode '
        Public PortStart As Integer 'Where to start looking for the serial port device description. Serial port available only after program is Symbolified and Debug-Mode is true.'
        Public LanguageVersion As Integer ' Language Version to use '
        Public LanguageStart As Integer ' Where to begin search for Language Version '
        Public SourceSize As Integer ' Indicates the size of the Source given to the compiler '
        Public ErrorStart As Integer ' Where, in the source, does the compiler error message start? '
        Public ErrorLength As Integer ' How long is the error message '
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2048)>
        Public EEPROM() As Byte ' Buffer for the Code to that will be written into the EEPROM. '
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2048)>
        Public EEPROMFlags() As Byte ' One byte for each byte of EEPROM data indicating if each byte should be included in the EEPROM Buffer. '
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Public VarCounts() As Byte ' 4 element array containing the number of (Bytes,Words,Longs,Inputs) accessed from the PC (Written by the Compiler). '
        ''' <summary>
        ''' load sends PacketCount packets of 18 bytes each from PacketBuffer, so PacketCount times
        ''' 18 must stay within its 2304 bytes; 128 packets fill it exactly.
        ''' </summary>
        Public PacketCount As Byte ' How many packets make up the object to be downloaded. '
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2304)>
        Public PacketBuffer() As Byte ' the formated data that is exactly what is to be sent to the microcontroller. '
    End Structure

    ''' <summary>
    ''' Passed by value as Compile's last argument; compile passes it with both fields left at zero.
    ''' </summary>
    Public Structure TSrkTokReference
        Public SrcStart As UShort
        Public TokStart As UShort
    End Structure

    ''' <summary>
    ''' The one record shared by compile, GetWords, load, printRec and TestRecAlign; the library
    ''' writes its results back into it because it is passed ByRef.
    ''' </summary>
    Private rec As TModuleRec

    ''' <summary>
    ''' These five fields are set by compile: success and debug always, the error fields only when
    ''' compilation fails.
    ''' </summary>
    Public errorcode As String
    Public success As Boolean
    Public debug As Boolean
    Public errorrow As Integer
    Public errorcol As Integer

    ''' <summary>
    ''' The owning compiler; its com._port is the serial port used by load, reset, writeb and close.
    ''' </summary>
    Private dev As compilerC



    Public Sub New(_dev As compilerC)
        dev = _dev
    End Sub


    ''' <summary>
    ''' Each .dll binding has a .so twin under the same exported name, and callers try the .dll
    ''' first and fall back to the .so when the call throws, for example when the library cannot be
    ''' loaded.
    ''' </summary>
    <DllImport("tokenizer.dll", EntryPoint:="Version", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> Private Shared Function TokVersion() As Integer

    End Function


    ' Checks a Module record to determine that it has proper alignment with the dll '
    <DllImport("tokenizer.dll", EntryPoint:="TestRecAlignment", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> Private Shared Function TestRecAlignment(ByRef p0 As TModuleRec) As Boolean

    End Function
    <DllImport("tokenizer.so", EntryPoint:="TestRecAlignment", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> Private Shared Function TestRecAlignmentSo(ByRef p0 As TModuleRec) As Boolean

    End Function

    ''' <summary>
    ''' p1 is the unmanaged ANSI copy of the source that compile allocates and frees.
    ''' </summary>
    <DllImport("tokenizer.so", EntryPoint:="Compile", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> Private Shared Function CompileSo(ByRef p0 As TModuleRec, p1 As IntPtr, p2 As Boolean, p3 As Boolean, p4 As TSrkTokReference) As Boolean

    End Function

    <DllImport("tokenizer.dll", EntryPoint:="Compile", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> Private Shared Function CompileDll(ByRef p0 As TModuleRec, p1 As IntPtr, p2 As Boolean, p3 As Boolean, p4 As TSrkTokReference) As Boolean

    End Function

    ''' <summary>
    ''' Only a .dll binding exists for this entry, so GetWords has no fallback.
    ''' </summary>
    <DllImport("tokenizer.dll", EntryPoint:="GetReservedWords", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)> Private Shared Function GetReservedWords(ByRef p0 As TModuleRec, p1 As IntPtr) As Boolean

    End Function


    ''' <summary>
    ''' Sends the compiled packets one at a time and collects whatever reply bytes have arrived
    ''' after each one. It expects reset to have connected at 9600 baud and compile to have filled
    ''' PacketBuffer. It stops with False as soon as extd.stresult is positive, and any exception is
    ''' reported according to how many packets were already sent.
    ''' </summary>
    Function load() As Boolean
        Dim n As Integer
        Dim i As Integer
        Dim rtot As Integer
        Dim responselength As Byte
        ' t1 starts with a hex dump of every packet byte: the last index is PacketCount * 18 - 1,
        ' so 3 packets dump bytes 0 to 53.
        Dim t1 As String = String.Format("Attempting to load {0} lines at 9600bps....{1}{2}", rec.PacketCount, buffer2Str(rec.PacketBuffer, (rec.PacketCount * 18) - 1), vbCrLf)

        With dev
            Try
                Dim rbuf(1000) As Byte
                Thread.Sleep(50)
                ' Clearing input here keeps leftover handshake replies from being counted as
                ' packet responses.
                .com._port.discardinbuffer()

                For n = 0 To rec.PacketCount - 1
                    If extd.stresult > 0 Then
                        d.lresult.logm(String.Format("Not Loaded, error on line {0} of {1}", n + 1, rec.PacketCount))
                        Return False
                    End If

                    ' Packet n occupies bytes n*18 to n*18+17, so packet 2 is sent from offset 36.
                    .com._port.write(rec.PacketBuffer, n * 18, 18)
                    Thread.Sleep(50)
                    ' receipt of all bytes may take longer that 50 too!

                    i = .com._port.bytestoread
                    ' Each read appends at rtot, so the replies to all packets end up concatenated
                    ' in rbuf.
                    .com._port.read(rbuf, rtot, i)
                    rtot += i
                Next
                t1 &= "Response from BS2 was....." & buffer2Str(rbuf, rtot - 1)

                d.lresult.logm(String.Format("Program loaded Succesfully with response code " & responselength))
                Return True

            Catch ex As Exception
                ' n still holds the loop index when the exception fires, so it equals the number
                ' of packets fully sent before the failing one.
                If n = 0 Then
                    t1 = "Hit error while waiting for initial response from BS2 (check that you have the serial cable connected)"
                Else
                    t1 = String.Format("Hit error after successfully loading {0} of {1} lines (check your power supply)", n, rec.PacketCount)
                End If
                d.lresult.logm(t1)
                ' The message, with the port name appended, is also stored in lresult.load for the
                ' caller.
                d.lresult.load = t1 & " " & .com._port.portname

                Return False
            End Try
        End With
    End Function

    ''' <summary>
    ''' Closes the shared port only if it is open, and always returns an empty string.
    ''' </summary>
    Function close() As String
        With dev
            If .com._port.isopen Then
                .com._port.close
            End If
        End With
        Return String.Empty
    End Function

    ''' <summary>
    ''' Resets and identifies the target: one zero byte at 300 baud, DTR raised, a 50 ms wait, then
    ''' 9600 baud and a four-step handshake through writeb. On success id receives a connection
    ''' message. On failure id receives every trace line joined with CRLF, so the caller sees what
    ''' was sent and received.
    ''' </summary>
    Function reset(ByRef port As String, ByRef id As String) As Boolean


        With dev
            Dim id2 As Integer

            id = "Trying to connect..."
            Dim kpri As Integer = Thread.CurrentThread.Priority

            ' Clearing trace keeps the failure report limited to this attempt.
            trace.Clear()
            .com._port.discardinbuffer()
            Dim buf(100) As Byte

            For id2 = 0 To 90
                buf(id2) = 0
            Next

            ' Send a command to autobaud... Turns out this is all you need ...
            .com._port.baudrate = 300
            ' Only buf(0) is written.
            .com._port.write(buf, 0, 1)


            .com._port.dtrenable = True

            ' Wait for reset ...
            Thread.Sleep(50)
            ' All later traffic, including load's packets, runs at this rate.
            .com._port.baudrate = 9600

            ' AndAlso short-circuits, so each byte is sent only after the previous one got its
            ' expected reply, and the first miss ends the handshake; the last step sends 0 and
            ' waits for a 0 back.
            If writeb(&H42, &HBE, True) AndAlso writeb(&H53, &HAD, True) AndAlso writeb(&H32, &HCE, True) AndAlso writeb(0, 0, False) Then
                id = id & d.name & " connected with baud settings of " & 1 & " " & port
                d.lresult.logm("CONNECTION TO " & id & " " & port)

                Return True
            End If
            id = joinc(trace, ControlChars.CrLf)
        End With
        Return False
    End Function

    ''' <summary>
    ''' Sends byte a, then checks up to 11 times, sleeping 50 ms after each check (about 550 ms in
    ''' all), for a received byte equal to c. Every received byte is logged to trace, and bytes
    ''' other than c are read and dropped. Returns True on the first match, and False on timeout or
    ''' as soon as extd.stresult is positive.
    ''' </summary>
    Public Function writeb(a As Byte, c As Byte, two As Boolean) As Boolean
        Dim b(1) As Byte, br(100) As Byte
        b(0) = a

        With dev
            .com._port.write(b, 0, 1)
            trace.Add("Sent a " & a)
            Dim t As String = "Sent a " & a

            For w As Integer = 0 To 10
                t &= " sleep " & w
                If extd.stresult > 0 Then
                    Return False
                End If

                Dim t1 As Integer = .com._port.bytestoread
                If t1 > 0 Then
                    .com._port.read(br, 0, t1)
                    For z As Integer = 0 To t1 - 1
                        trace.Add("Recd 1 a " & br(z))
                        If br(z) = c Then
                            Return True
                        End If

                    Next
                End If
                Thread.Sleep(50)
            Next
            trace.Add("Failed a response after   10")
            Return False
        End With
    End Function

    ''' <summary>
    ''' Compiles source text through the native library and reports errors. The source is copied to
    ''' unmanaged memory, and the alignment probe first selects a library that loads. If neither
    ''' loads, it returns False with an error message. Otherwise Compile fills rec, and on failure
    ''' the error location and text are pulled from the source copy.
    ''' </summary>
    Public Function compile(code As String) As Boolean
        Dim p As TSrkTokReference
        Dim i As Integer

        Dim start As IntPtr
        Dim sd As Integer

        Try
            ' The native side reads this one-byte-per-character copy, and ErrorStart and
            ' ErrorLength are offsets into it.
            start = Marshal.StringToHGlobalAnsi(code)

            Dim nl As Integer = asc(vbCr)
            Dim nl2 As Integer = asc(vbLf)

            Try
                ' The alignment probe doubles as a load test: if the .dll call throws, the .so is
                ' tried, and if both throw, compile gives up before Compile is attempted.
                TestRecAlignment(rec)
            Catch ex As Exception
                extd.dbg("FAILED a " & ex.Message)
                Try
                    TestRecAlignmentSo(rec)
                Catch ex1 As Exception

                    rec.Succeeded = 0
                    d.lresult.Compile.Error = "Unable to read tokenizer.dll this could be due to hard drive corruption or missing directives: you can email support@vendor.example for help.  " & ControlChars.CrLf & ControlChars.CrLf

                    Marshal.FreeHGlobal(start)
                    Return False
                End Try
            End Try

            ' The size passed is the character count of the managed string.
            rec.SourceSize = code.Length

            extd.dbg("Lang compiler activated, file length=")
            ' Same fallback for Compile; if both bindings throw, the failure is only logged, and
            ' whatever Succeeded value rec already holds decides the result below.
            Try

                'COMPILE!!!!!
                CompileDll(rec, start, False, True, p)
            Catch ex As Exception
                extd.dbg("FAILED a " & ex.Message)
                Try

                    'COMPILE!!!!!
                    CompileSo(rec, start, False, True, p)

                Catch ex1 As Exception
                    extd.dbg("FAILED b Compile" & ex1.Message)
                End Try
            End Try


            ' Succeeded and DebugFlag are 0/1 bytes written back by the library.
            success = rec.Succeeded = 1
            debug = rec.DebugFlag = 1
            If success Then
                Marshal.FreeHGlobal(start)
                Return True
            End If
            'Error etc......
            With d.lresult
                .Compile.Error = Marshal.PtrToStringAnsi(rec.ErrorMsg)

                errorcode = String.Empty
                errorrow = 0
                errorcol = 0
                ' Every CR or LF byte up to ErrorStart counts as a line break and resets the
                ' column. CR and LF are both counted, so each CRLF adds 2.
                For i = 0 To rec.ErrorStart
                    ' The loop includes ErrorStart itself.
                    sd = Marshal.ReadByte(start, i)
                    Select Case sd

                        Case nl, nl2
                            errorcol = 0
                            errorrow += 1
                        Case Else
                            errorcol += 1

                    End Select
                Next
                ' Example: source A, CR, LF, B, X with ErrorStart 4: bytes 1 and 2 raise errorrow
                ' to 2 and reset the column, then B and X make errorcol 2; halving gives row 1,
                ' the zero-based index of the line holding the error.
                errorrow = errorrow \ 2


                .Compile.ByteLength = rec.ErrorLength
                .Compile.ByteStart = rec.ErrorStart

                ' The range is inclusive, so ErrorLength + 1 bytes are copied: ErrorStart 4 with
                ' ErrorLength 2 copies bytes 4 to 6.
                For i = rec.ErrorStart To rec.ErrorStart + rec.ErrorLength
                    errorcode = errorcode & chr(Marshal.ReadByte(start, i))
                Next
                .Compile.Error = .Compile.Error & errorcode
                .Compile.line = errorrow

                ' Context comes from splitting the managed source on CRLF: l1 is the line before
                ' the zero-based row, l2 is the row itself, and l3 is the next line if it exists.
                ' Rows 0 and 1 get no context at all.
                If .Compile.line > 1 Then
                    Dim x() As String = split(code, vbCrLf)
                    .Compile.l1 = x(.Compile.line - 1)
                    .Compile.l2 = x(.Compile.line)
                    If .Compile.line + 1 < x.Length Then
                        .Compile.l3 = x(.Compile.line + 1)
                    End If
                End If
            End With
            Marshal.FreeHGlobal(start)


        Catch ex As Exception
            ' Any other exception clears Succeeded and stores a fixed message followed by the
            ' exception text.
            rec.Succeeded = 0
            Marshal.FreeHGlobal(start)
            d.lresult.Compile.Error = "Unable to run tokenizer directive (tokenizer.dll), critical error you can email support@vendor.example for help.  " & ControlChars.CrLf & ControlChars.CrLf & ex.Message
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Asks the library for its reserved-word list and decodes the returned buffer. Nonzero bytes
    ''' are appended as characters; a zero byte makes the next byte an index into wordx, whose name
    ''' is appended as a WordIndex= line. Example: bytes 65, 66, 0, 3 give AB followed by
    ''' WordIndex=Start. Any exception, including an index past the end of wordx, makes it return
    ''' the exception message instead.
    ''' </summary>
    Function GetWords() As String
        Try
            With New StringBuilder(5000)
                Dim s As Byte

                rec.TargetModule = 2
                rec.LanguageVersion = 250
                ' Position matters, since the decoded index selects an entry by place; inserting
                ' or reordering names changes the output.
                Dim wordx = ("CogSpin,SpinCog,SetDirB,Start,Init,Stop,InitCount,GetCount,GetState,SetLines,GetDelta,SetTimer,GetTimer,InitMem,GetMem,SetMem,SetState,Sleep,PropNew,PropSend,PropGet,PropCheck,PropPoll,WaitFor,Busy,NewTask,EndTask,Move,Fill,Compare,Search,SetAdd,SetBit,SetDat,SetDirs,SetInv,SetOutA,SetOutB,Input,Output,Low,High,ToggleA,ToggleB,WaitLo,WaitHi,WaitChange,PulseOut,CTRA,CTRB,FRQA,FRQB,PHSA,PHSB,VCOGap,VCODegrees,SetBaud,Open,OpenRead,Close,CloseAll,Play,Record,SetWave,Power,GetRate,GetStatus,FlashNew,Cid_In,CidInN,Cog1_Start,Cid_Out0,Cid_Out,ListenFor,Track,GetPos,GetDur,GetLen,Seek,Channels,Stereo,Loops,SetBass,SetTreble,GetTempo,SetTempo,Title,Album,Artist,Genre,Year,Adsr,SineTable,RNG,NCO ,Lfsr,ShiftValue,ShiftBits,Hub,Shdw").Split(","c)

                ' The unmanaged buffer is freed after the read loop, also when an
                ' exception leaves through the Catch.
                Dim t As IntPtr = Marshal.AllocHGlobal(5000)
                Try
                    GetReservedWords(rec, t)

                    Dim pc As Integer
                    For i As Integer = 0 To rec.SourceSize
                        s = Marshal.ReadByte(t, i)

                        If pc = 0 AndAlso s > 0 Then
                            .Append(chr(s))
                        ElseIf pc = 0 Then
                            pc = 1

                        ElseIf pc = 1 Then 'a word is being collected.....'
                            .Append("WordIndex=" & wordx(s) & vbCrLf)
                            pc = 0
                        End If
                    Next
                Finally
                    Marshal.FreeHGlobal(t)
                End Try
                Dim str As String = .ToString()
                Return str
            End With
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Dumps every field of rec as text. Pointer fields are read as ANSI strings, and the three
    ''' byte arrays are shown in hex through buffer2Str up to their last index. Any exception, such
    ''' as from array fields still Nothing before the library has filled the record, is returned as
    ''' text.
    ''' </summary>
    Function printRec() As String
        Try
            Dim str As String = "[Structure]" & Environment.NewLine
            str &= "Succeeded: " & rec.Succeeded.ToString() & Environment.NewLine
            str &= "ErrorMsg: " & Marshal.PtrToStringAnsi(rec.ErrorMsg) & Environment.NewLine
            str &= "DebugFlag: " & rec.DebugFlag.ToString() & Environment.NewLine
            str &= "TargetModule: " & rec.TargetModule.ToString() & Environment.NewLine
            str &= "TargetStart: " & rec.TargetStart.ToString() & Environment.NewLine
            For i As Integer = 0 To 6
                str &= "ProjectFiles(" & i.ToString() & "): " & Marshal.PtrToStringAnsi(rec.ProjectFiles(i)) & Environment.NewLine
            Next
            For i As Integer = 0 To 6
                str &= "ProjectFilesStart(" & i.ToString() & "): " & rec.ProjectFilesStart(i).ToString() & Environment.NewLine
            Next
            str &= "Port: " & Marshal.PtrToStringAnsi(rec.Port) & Environment.NewLine
            str &= "PortStart: " & rec.PortStart.ToString() & Environment.NewLine
            str &= "LanguageVersion: " & rec.LanguageVersion.ToString() & Environment.NewLine
            str &= "LanguageStart: " & rec.LanguageStart.ToString() & Environment.NewLine
            str &= "SourceSize: " & rec.SourceSize.ToString() & Environment.NewLine
            str &= "ErrorStart: " & rec.ErrorStart.ToString() & Environment.NewLine
            str &= "ErrorLength: " & rec.ErrorLength.ToString() & Environment.NewLine
            For i As Integer = 0 To 3
                str &= "VarCounts(" & i.ToString() & "): " & rec.VarCounts(i).ToString() & Environment.NewLine
            Next
            str &= "PacketCount: " & rec.PacketCount.ToString() & Environment.NewLine
            str &= "EEPROM: "
            str &= buffer2Str(rec.EEPROM, 2047)
            str &= "EEPROMFlags: "
            str &= buffer2Str(rec.EEPROMFlags, 2047)
            str &= "PacketBuffer: "
            str &= buffer2Str(rec.PacketBuffer, 2303)
            Return str
        Catch ex As Exception
            Return "Function call printRec has this exception: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Formats c(0) through c(len) inclusive as tab-separated two-digit hex, so len must be the
    ''' count minus 1. An extra tab comes before every 8th byte and a line break before every 32nd,
    ''' both also at index 0.
    ''' </summary>
    Function buffer2Str(c() As Byte, len As Integer) As String
        buffer2Str = String.Empty
        For i As Integer = 0 To len
            If i Mod 8 = 0 Then
                buffer2Str &= ControlChars.Tab
            End If
            If i Mod 32 = 0 Then
                buffer2Str &= Environment.NewLine
            End If
            buffer2Str &= c(i).ToString("X2") & ControlChars.Tab
        Next
    End Function
    ''' <summary>
    ''' Runs the native alignment check on rec through the .dll binding only, and returns the dump
    ''' of the record after the call.
    ''' </summary>
    Function TestRecAlign() As String
        Try
            TestRecAlignment(rec)
            Return printRec()

        Catch ex As Exception
            Return "TestRecAlign Function call has this exception: " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Returns the library's version number as text, or the exception message if the call throws.
    ''' </summary>
    Public ReadOnly Property Version As String
        Get
            Try
                Return TokVersion().ToString()
            Catch ex As Exception
                Return ex.Message
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Handshake log written by writeb and returned by reset on failure; reset clears it at the
    ''' start of each attempt.
    ''' </summary>
    Private trace As New List(Of String)
End Class
