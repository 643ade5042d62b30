' Runs an external compiler, one executable per device under the application folder, on the source
' file fn. Standard output is read line by line to drive progress and detect the parse and write
' stages. Error output arrives asynchronously in gotError2, which keeps every line in the lines
' list and turns "*** error -" messages into load or compile errors with a line number. The return
' value is the err flag, which is raised by a "writing" line; in simulation mode the method
' returns True as soon as the parse succeeds.
Imports System.IO
Imports System.Text.RegularExpressions
Imports vpwidget
Public Class picaxeC : Inherits compilerC
    Private lastfilename As String

    Private lines As New List(Of String)
    Public Shared text As String = "02/09/06"
    Sub New()
        Me.ext = ".bas"
        Me.id = 4
        hidemenu = True
        noconnect = True
    End Sub
    Overrides Function getDocs() As Boolean
    End Function
    Overrides Function loadimg(ByVal mode As Integer) As Boolean
        Return True
    End Function

    Overrides Function compile(ByRef didcom As Boolean) As Boolean
        Dim so As String
        Dim outstr As String

        Dim asmf As String
        Dim dev As String
        Dim lo As New Dictionary(Of String, String)
        Dim sel As String
        Dim err As Boolean
        lines.Clear()
        ' rslt comes from the base class; a reply starting with "sorry" in any case, or ending in
        ' "Supported.", stops the run before anything is launched.
        If rslt.ToLower.StartsWith("sorry") Or rslt.EndsWith("Supported.") Then
            d.lresult.load = "This is not best basic"
            Return False
        End If
        ' The argument is "-b" joined directly to rslt, then a space, then fn between two chr(34)
        ' characters.
        outstr = "-b" + rslt + " " + vpwidget.globals.chr(34) + fn + vpwidget.globals.chr(34)
        dev = d.custom.device

        asmf = Globals.pcmb(extd.appdir, "best basic/" & dev)

        extd.dbg(asmf)
        ' The tool counts as present under either the bare device name or the same name with
        ' ".exe".
        If Not File.Exists(asmf) And Not File.Exists(asmf & ".exe") Then
            extd.msg("There is no version of best basic for " + dev + " located at " + asmf + " Please add device and restart vp", "vp")
            Return False
        End If

        ' The PATH entry appends the tool's own folder to the existing path and is handed to
        ' callDos with the tool name, the source folder and the arguments.
        lo("PATH") = "path=%PATH%;" & extd.getdir(asmf)
        d.lresult.logm("*** - " + asmf)
        extd.dbg(outstr)
        d.lresult.Compile.Filename = fn
        d.lresult.Compile.Error = String.Empty
        Dim PA As Process = extd.callDos(lo, Path.GetFileName(asmf), extd.getdir(fn), outstr, AddressOf gotError2)

        If Not PA Is Nothing Then

            With PA.StandardOutput
                Do While Not .EndOfStream
                    so = .ReadLine.Trim
                    d.lresult.logm(so)
                    ProgressD.upd(so, 0)
                    If so = "parse ok" Then
                        ProgressD.upd(so, 10)
                        ' In simulation mode a successful parse is enough, and the rest of the
                        ' output is discarded.
                        If d.how = doS.sim Then
                            .ReadToEnd()
                            PA.WaitForExit()
                            PA.Dispose()
                            Return True
                        End If
                    ElseIf so.StartsWith("assemble") Then
                        ProgressD.upd(so, 10)
                    ElseIf so.EndsWith("data") Then
                        sel = "data "
                        ProgressD.upd(sel, 10)
                        ' After a line ending in "data", single characters are read while they are
                        ' spaces, each adding 5 to progress; the first non-space character ends
                        ' the loop and is consumed from the stream.
                        Do While CStr(vpwidget.globals.chrw(.Read)) = " "
                            ProgressD.upd(sel, 5)
                        Loop
                    ElseIf so.StartsWith("writing") Then
                        ProgressD.upd(so, 20)
                        err = True
                    End If
                Loop
            End With
            PA.WaitForExit()
            PA.Dispose()
        End If
        With d.lresult
            If Not err AndAlso .Compile.line > 0 Then
                Dim srcLines() As String = IO.File.ReadAllLines(fn)
                .Compile.l1 = srcLines(.Compile.line - 1)
                .Compile.l2 = srcLines(.Compile.line)
                If .Compile.line + 1 < srcLines.Length Then .Compile.l3 = srcLines(.Compile.line + 1)
            End If
        End With


        ' Error-stream lines are logged after all standard output, whatever order they arrived in.
        For Each so In lines
            d.lresult.logm(so)
        Next

        extd.dbg(d.lresult.getlog)
        Return err
    End Function

    Sub gotError2(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        Dim m As Match
        ' This local hides the d used elsewhere in the class, which is why the result object is
        ' reached through vpwidget.globals.d here.
        Dim d As Integer
        ' In VB a Nothing string equals String.Empty, so the null Data that ends the stream is
        ' skipped as well.
        If e.Data = String.Empty Then Exit Sub
        lines.Add(e.Data)
        'Is this an Error ?
        m = Regex.Match(e.Data, "\*\*\* error - (.*)")
        If m.Success Then
            Dim s As String = m.Groups(1).Value
            ' Messages starting with "file" or "not om match" count as load failures and carry no
            ' line number.
            If s.StartsWith("file") Or s.StartsWith("not om match") Then
                vpwidget.globals.d.lresult.load = s
            Else
                With vpwidget.globals.d.lresult
                    .Compile.Error = m.Groups(1).Value
                    d = lines.Count - 1 'represents the index of the last error we hit
                    If d > 0 Then
                        m = Regex.Match(lines(d - 1), "on line (\d+)")
                        If m.Success Then
                            .Compile.line = vali(m.Groups(1).Value) - 1
                            If d > 2 Then
                                .Compile.Detail = lines(d - 3) + vpwidget.globals.vbCrLF + lines(d - 2)
                            End If
                        End If
                    End If
                End With
            End If
        End If
    End Sub

    Overrides Function doReset() As Boolean
        Return True
    End Function


End Class
