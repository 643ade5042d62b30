' Stands in for cPropGCC, the PropGCC (Propeller GCC) project and build support that vplib's
' PropellerC, allW and the propgcc output handlers use (an outside assembly that cannot be had
' here). A plain stand-in with the members vplib calls: it reads a project file (the main source
' first, then the other files, and ">option" lines), builds a source with propeller-elf-gcc and
' loads the result with propeller-load when that toolchain is on the PATH, and says it is missing
' otherwise.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports vpwidget

Public Class cPropGCC
    ''' <summary>The project's files, full paths, main source first.</summary>
    Public srcf As New List(Of String)
    ''' <summary>The project's options: ">name=value" lines as name and value, ">-flag" lines as flag and "".</summary>
    Public opts As New Dictionary(Of String, String)
    ''' <summary>The project's folder; the tools run there.</summary>
    Public workingdir As String = String.Empty
    ''' <summary>Every error-stream line of the last build.</summary>
    Public errl As New List(Of String)
    Private log As New StringBuilder
    Private failure As String
    Private elf As String

    Public Sub parse(ByVal fn As String)
        workingdir = Path.GetDirectoryName(Path.GetFullPath(fn))
        srcf.Clear()
        opts.Clear()
        For Each l As String In File.ReadAllLines(fn)
            l = l.Trim
            If l = String.Empty Then Continue For
            If l.StartsWith(">") Then
                Dim i As Integer = l.IndexOf("="c)
                If i > 0 AndAlso Not l.StartsWith(">-") Then
                    opts(l.Substring(1, i - 1)) = l.Substring(i + 1)
                Else
                    opts(l.Substring(1)) = String.Empty
                End If
            Else
                srcf.Add(Path.Combine(workingdir, l))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds fn (with the project's other C/C++ sources) into an .elf, which becomes cbinary; rslt
    ''' gets the build output. The first compiler error is returned with its place in the file.
    ''' </summary>
    Public Function loadc(ByRef rslt As String, ByVal fn As String, ByVal dbgfile As String, ByRef cbinary As String) As compilerC.CompileErr
        Dim ce As New compilerC.CompileErr
        errl.Clear()
        log.Clear()
        failure = Nothing
        If workingdir = String.Empty Then workingdir = Path.GetDirectoryName(Path.GetFullPath(fn))
        Dim gcc As String = findtool("propeller-elf-gcc")
        If gcc Is Nothing Then
            ce.Error = "propeller-elf-gcc (PropGCC) was not found on the PATH"
            rslt = ce.Error
            Return ce
        End If
        elf = Path.ChangeExtension(Path.GetFullPath(fn), ".elf")
        Dim args As New StringBuilder
        Dim mem As String = Nothing
        args.Append(If(opts.TryGetValue("memtype", mem), "-m" & mem.Split(" "c)(0), "-mlmm"))
        args.Append(" " & If(opts.ContainsKey("optimize"), opts("optimize"), "-Os"))
        For Each k As String In opts.Keys
            If k.StartsWith("-") Then args.Append(" " & k)
        Next
        If dbgfile > String.Empty Then args.Append(" -g")
        args.AppendFormat(" -o ""{0}"" ""{1}""", elf, fn)
        For Each s As String In srcf
            If Not String.Equals(Path.GetFullPath(s), Path.GetFullPath(fn), StringComparison.OrdinalIgnoreCase) AndAlso Regex.IsMatch(s, "\.(c|cpp|cc|s)$", RegexOptions.IgnoreCase) Then
                args.AppendFormat(" ""{0}""", s)
            End If
        Next
        Dim code As Integer = run(gcc, args.ToString)
        For Each l As String In errl
            Dim m As Match = Regex.Match(l, "^(.+?):(\d+):(?:\d+:)?\s*(?:fatal )?error:\s*(.*)$")
            If m.Success Then
                errorat(ce, Path.Combine(workingdir, m.Groups(1).Value), CInt(m.Groups(2).Value), m.Groups(3).Value)
                Exit For
            End If
        Next
        If code <> 0 AndAlso ce.Error = String.Empty Then ce.Error = If(failure, "propeller-elf-gcc failed with exit code " & code)
        If ce.Error = String.Empty Then cbinary = elf
        rslt = log.ToString
        Return ce
    End Function

    ''' <summary>Loads the last build to RAM (or EEPROM when the device asks for it) with propeller-load and runs it.</summary>
    Public Sub load()
        Dim pl As String = findtool("propeller-load")
        If pl Is Nothing Then Throw New Exception("propeller-load (PropGCC) was not found on the PATH")
        Dim args As String = String.Format("{0} -r ""{1}""", If(globals.d IsNot Nothing AndAlso globals.d.toEEPROM, "-e", String.Empty), elf)
        If globals.d IsNot Nothing AndAlso globals.d.portd IsNot Nothing AndAlso globals.d.portd.port > String.Empty Then args = "-p " & globals.d.portd.port & " " & args
        If run(pl, args) <> 0 Then Throw New Exception(If(failure, "propeller-load failed"))
    End Sub

    ''' <summary>One line of tool output.</summary>
    Public Sub upd(ByVal s As String)
        SyncLock log
            log.AppendLine(s)
        End SyncLock
    End Sub

    ''' <summary>A line that tells the build or load failed.</summary>
    Public Sub failt(ByVal s As String)
        SyncLock log
            If failure Is Nothing Then failure = s
            log.AppendLine(s)
        End SyncLock
    End Sub

    ''' <summary>Fills ce with the error and its place: 1-based line, ByteStart the 1-based offset of the line.</summary>
    Private Sub errorat(ByVal ce As compilerC.CompileErr, ByVal file As String, ByVal line As Integer, ByVal msg As String)
        ce.Error = msg
        ce.Filename = file
        ce.line = line
        If Not IO.File.Exists(file) Then Return
        Dim l() As String = IO.File.ReadAllLines(file)
        Dim pos As Integer = 1
        For i As Integer = 0 To Math.Min(line, l.Length + 1) - 2
            pos += l(i).Length + 2
        Next
        ce.ByteStart = pos
        If line >= 2 AndAlso line - 2 < l.Length Then ce.l1 = l(line - 2)
        If line >= 1 AndAlso line - 1 < l.Length Then
            ce.l2 = l(line - 1)
            ce.ByteLength = l(line - 1).Length
        End If
        If line < l.Length Then ce.l3 = l(line)
    End Sub

    Private Function run(ByVal tool As String, ByVal args As String) As Integer
        Dim psi As New ProcessStartInfo(tool, args) With {.WorkingDirectory = workingdir, .UseShellExecute = False,
            .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
        Using p As Process = Process.Start(psi)
            AddHandler p.ErrorDataReceived, Sub(o, e)
                                                If e.Data Is Nothing Then Return
                                                SyncLock errl
                                                    errl.Add(e.Data)
                                                End SyncLock
                                                If e.Data.Contains("error") Then failt(e.Data) Else upd(e.Data)
                                            End Sub
            p.BeginErrorReadLine()
            Do Until p.StandardOutput.EndOfStream
                upd(p.StandardOutput.ReadLine)
            Loop
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Private Shared Function findtool(ByVal name As String) As String
        For Each d As String In If(Environment.GetEnvironmentVariable("PATH"), String.Empty).Split(Path.PathSeparator)
            For Each n As String In {name, name & ".exe"}
                Try
                    Dim p As String = Path.Combine(d, n)
                    If IO.File.Exists(p) Then Return p
                Catch ex As ArgumentException
                End Try
            Next
        Next
        Return Nothing
    End Function
End Class
