' Stand-in for cPropGCC, the PropGCC (propeller-elf-gcc) project and compile support (outside
' code, with a toolchain that is not installed here). It reads SimpleIDE project files (.side:
' the sources one a line, options on lines starting with ">") and compiles a C/C++ source with
' propeller-elf-gcc and propeller-load when they are on the PATH; without them, the compile
' result says so.
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports vpwidget

Public Class cPropGCC
    ''' <summary>The project's folder; build tools run there.</summary>
    Public workingdir As String = String.Empty
    ''' <summary>The project's sources as full paths, the main one first.</summary>
    Public srcf As New List(Of String)
    Private options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Reads a .side project file.</summary>
    Public Sub parse(ByVal fn As String)
        workingdir = IO.Path.GetDirectoryName(IO.Path.GetFullPath(fn))
        srcf.Clear()
        options.Clear()
        For Each l As String In IO.File.ReadAllLines(fn)
            l = l.Trim
            If l = String.Empty Then Continue For
            If l.StartsWith(">") Then
                Dim kv As String() = l.Substring(1).Split(New Char() {"="c}, 2)
                options(kv(0).Trim) = If(kv.Length > 1, kv(1).Trim, String.Empty)
            Else
                srcf.Add(IO.Path.Combine(workingdir, l))
            End If
        Next
    End Sub

    ''' <summary>Compiles fn to an ELF file next to it and makes the loadable binary cbinary from
    ''' it. rslt gets the tools' output. The first "file:line:col: error: text" becomes the
    ''' result's position and text; a missing toolchain is an error too.</summary>
    Public Function loadc(ByRef rslt As String, ByVal fn As String, ByRef dbgfile As String, ByRef cbinary As String) As compilerC.CompileErr
        Dim r As New compilerC.CompileErr
        If workingdir = String.Empty Then workingdir = IO.Path.GetDirectoryName(IO.Path.GetFullPath(fn))
        Dim gcc As String = findTool("propeller-elf-gcc"), load As String = findTool("propeller-load")
        If gcc Is Nothing OrElse load Is Nothing Then
            r.Error = "PropGCC (propeller-elf-gcc, propeller-load) is not installed"
            rslt = r.Error
            Return r
        End If
        Dim elf As String = IO.Path.ChangeExtension(fn, ".elf")
        Dim model As String = If(options.ContainsKey("memtype"), options("memtype"), "lmm")
        Dim opt As String = If(options.ContainsKey("optimize"), options("optimize"), "-Os")
        Dim out As String = run(gcc, String.Format("-m{0} {1} -o ""{2}"" ""{3}""", model, opt, elf, fn), r)
        If r.Error = String.Empty Then
            cbinary = IO.Path.ChangeExtension(fn, ".binary")
            out &= run(load, String.Format("-s ""{0}""", elf), r)
            dbgfile = elf
        End If
        rslt = out
        Return r
    End Function

    Private Function run(ByVal exe As String, ByVal args As String, ByVal r As compilerC.CompileErr) As String
        Dim psi As New ProcessStartInfo(exe, args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.WorkingDirectory = workingdir
        Using p As Process = Process.Start(psi)
            Dim errText As String = p.StandardError.ReadToEnd
            Dim outText As String = p.StandardOutput.ReadToEnd & errText
            p.WaitForExit()
            If p.ExitCode <> 0 Then
                Dim m As Match = Regex.Match(errText, "^(.+?):(\d+):(\d+): error: (.*)$", RegexOptions.Multiline)
                If m.Success Then
                    r.Filename = m.Groups(1).Value
                    r.line = CInt(m.Groups(2).Value) - 1
                    r.Error = m.Groups(4).Value.Trim
                Else
                    r.Error = If(errText.Trim = String.Empty, IO.Path.GetFileName(exe) & " failed", errText.Trim)
                End If
                r.Detail = outText
            End If
            Return outText
        End Using
    End Function

    Private Shared Function findTool(ByVal name As String) As String
        For Each d As String In If(Environment.GetEnvironmentVariable("PATH"), String.Empty).Split(IO.Path.PathSeparator)
            For Each n As String In New String() {name, name & ".exe"}
                If d <> String.Empty AndAlso IO.File.Exists(IO.Path.Combine(d, n)) Then Return IO.Path.Combine(d, n)
            Next
        Next
        Return Nothing
    End Function
End Class
