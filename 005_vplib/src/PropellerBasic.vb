' Two controls share this file. profilerp draws a ranked profile of up to 256 entries from
' d.cfg.functprofile: a percentage column, a name column and green bars. It paints into an
' off-screen canvas bitmap that resiz rebuilds whenever the control is resized. propBasic runs an
' external translator on the source file fn and reads back the error file it writes. It only calls
' the inherited compile when the translated output appears, and by then fn points at that output.
Imports vpwidget

''' <summary>
''' All drawing goes into canvas first, and each paint copies the whole bitmap onto the control.
''' </summary>
Public Class profilerp
    Inherits DebItem
    Dim canvas As Image
    Public Sub New()
        ' A 1x1 placeholder lets a paint that comes before the first resiz still draw without
        ' error.
        canvas = New Bitmap(1, 1)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Overrides Sub upd()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Each profile value packs two things: the count is in the bits above the low 8, and the entry
    ''' index is in the low 8 bits.
    ''' </summary>
    Private Sub profilerp_Paint(ByVal b As Object, ByVal c As PaintEventArgs) Handles Me.Paint
        Try
            Dim g As Graphics = Graphics.FromImage(canvas)
            Dim vals As Long() = New Long(255) {}
            Dim aw As Integer
            Dim asum, ki As Long
            Dim cof, o As Integer

            ' The percentage text starts at half the width, and the bars start at three quarters
            ' of it.
            Dim maxw As Integer = Me.Width \ 2
            Dim k As Integer = (Me.Width * 3) \ 4
            g.Clear(Color.White)
            If TypeOf a.adb Is debuglogic Then
                Dim p As debuglogic = CType(a.adb, debuglogic)
                System.Array.Copy(d.cfg.functprofile, vals, 256)
                ' The sort is ascending, so walking from index 255 downward visits the largest
                ' counts first.
                Array.Sort(Of Long)(vals)
                aw = 255
                ' The total is summed over all 256 entries, so each row's percentage is a share of
                ' everything.
                While aw >= 0
                    asum += vals(aw) >> 8
                    aw -= 1
                End While

                aw = 255
                While aw >= 0
                    ki = vals(aw) >> 8
                    ' Rows stop at the first zero count, because every entry below it is zero too.
                    If ki Then
                        Try
                            cof = vals(aw) And 255
                        Catch
                            cof = 0
                        End Try
                        ' Gives two decimals with integer maths. For example, with ki=3 and
                        ' asum=8: 10000*3\8 = 3750, then 3750/100 = 37.5.
                        g.DrawString(((CLng(100 * 100) * ki \ asum) / 100.0#).ToString & ag.co(1280462021), Font, Brushes.Black, maxw, o)
                        Try
                            g.DrawString(p.funcname(cof), Font, Brushes.Black, 0.0F, o)
                        Catch ex As Exception
                        End Try

                        o += Font.Height

                    Else
                        Exit While
                    End If
                    aw -= 1
                End While
                ' The end bound is read once, so this loop runs from 255 down to 0. It draws a bar
                ' for all 256 rows, and zero counts get width 0.
                aw = 0
                o = 0
                ' The guard keeps the integer divide below from ever using a zero total.
                If asum > 0 Then
                    For aw = 255 To aw Step -1
                        ki = CInt(vals(aw) >> 8)
                        ' Bar width is the count's share of half the control width. For example,
                        ' ki=2, asum=8 and maxw=200 give 50 pixels.
                        g.FillRectangle(Brushes.Green, k, o, (ki * maxw) \ asum, Font.Height)
                        o += Font.Height
                    Next
                End If
                p = Nothing
            End If
            g.Dispose()
            c.Graphics.DrawImage(canvas, 0, 0)
        Catch ex As Exception
            Tracer(ag.co(1280462029) & ex.Message, 0)
        End Try
    End Sub
    ''' <summary>
    ''' The new bitmap is made before the old one is disposed, so canvas always holds an image that
    ''' is still valid.
    ''' </summary>
    Public Overrides Sub resiz()
        Try
            Dim img As Image = canvas
            Dim w As Integer
            If Me.Parent IsNot Nothing Then
                ' With no parent, w stays 0, and Math.Max then makes the bitmap 1 pixel wide.
                w = Me.Parent.Width - 25
            End If
            ' The height fits 32 rows of text. Only that many profile rows can show, even though
            ' there are 256 entries.
            canvas = New Bitmap(Math.Max(1, w), Math.Max(1, 32 * Me.Font.Height))
            ' The size depends only on the parent and the font. The Resize this raises builds the
            ' same size again, so it stops there.
            Me.Size = canvas.Size
            img.Dispose()
        Catch ex As Exception
            Tracer(ag.co(1280461600) & ex.Message, 0)
        End Try
    End Sub
    ''' <summary>
    ''' The background is never erased, because the canvas image covers the whole control on each
    ''' paint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(pevent As System.Windows.Forms.PaintEventArgs)
    End Sub
    Private Sub profilerp_Resize(ByVal b As Object, ByVal c As EventArgs) Handles Me.Resize
        resiz()
    End Sub

End Class
Public Class propBasic
    Inherits PropellerC
    Dim outlines As New List(Of String)
    Public Shared text As String = ag.co(1280448168)
    Sub New()
        MyBase.New()
        ext = ag.co(1280448152)
        id = 64
    End Sub
    ''' <summary>
    ''' Returns True only when the translator produced its output file. In that case fn is switched
    ''' to the moved copy. On every failure the message is left in d.lresult.Compile.Error.
    ''' </summary>
    Public Function Convert2Spin() As Boolean

        Convert2Spin = False
        Dim bbs As String = ae.cb.propbasic
        ' Group 1 of the match is the translator's path, and group 2 is its argument template.
        Dim r As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(bbs, ag.co(1280448132))
        Dim ttemp As String
        ' A saved source is kept: its translation takes the temp name, in the source's folder.
        If fn > String.Empty Then
            ttemp = String.Format(ag.co(1280448250), extd.getdir(fn))
        Else
            ttemp = String.Format(ag.co(1280448250), extd.makeUTempDir())
        End If
        Dim spinfile2, bfil, pasmcom, outtext As String
        bfil = extd.stripExtension(fn)
        spinfile2 = bfil & ag.co(1280470564)

        pasmcom = bfil & ag.co(1280448232)
        outtext = ag.co(1280448213)
        Dim q As Integer = 0
        Dim issu As Integer
        Try
            ' Old error and output files are removed first, so results from an earlier run are
            ' never read as new ones.
            If IO.File.Exists(pasmcom) Then
                IO.File.Delete(pasmcom)
            End If
            If Not r.Success Then
                d.lresult.Compile.Error = ag.co(1280447784) & bbs
                Return False
            End If
            Dim exn, cmdn As String
            exn = r.Groups(1).Value
            cmdn = r.Groups(2).Value
            ' The token found here is treated as three characters long. d.noVP strips it from the
            ' arguments, and otherwise it is appended when missing.
            q = cmdn.ToLower.IndexOf(ag.co(1280447860))
            If d.noVP Then
                If q > -1 Then
                    cmdn = cmdn.Substring(0, q) + cmdn.Substring(q + 3)
                End If
            Else
                If q = -1 Then
                    cmdn += ag.co(1280447842)
                End If
            End If
            ' The {0} placeholder in the template takes the source file name.
            cmdn = String.Format(cmdn, fn)
            ' Drops the first and last character of the captured path. For example, a 7-character
            ' capture leaves 5 characters.
            exn = exn.Substring(1, exn.Length - 2)
            If Not IO.File.Exists(exn) Then
                d.lresult.Compile.Error = String.Format(ag.co(1280447855), exn, vbCrLf)
                Return False
            End If
            Using p As New System.Diagnostics.Process
                With p.StartInfo
                    .FileName = exn
                    .UseShellExecute = False
                    .CreateNoWindow = True
                    .RedirectStandardOutput = True
                    .WorkingDirectory = IO.Path.GetDirectoryName(fn)
                    .Arguments = cmdn
                    If IO.File.Exists(spinfile2) Then
                        IO.File.Delete(spinfile2)
                    End If
                    p.Start()
                    ' After 10 seconds the code goes on, even if the translator is still running.
                    p.WaitForExit(10000)
                    outtext += vbCrLf & p.StandardOutput.ReadToEnd
                    Dim ob1() As String = Nothing
                    If IO.File.Exists(pasmcom) Then
                        Try
                            ob1 = IO.File.ReadAllLines(pasmcom)
                            IO.File.Delete(pasmcom)
                            For Each ob As String In ob1
                                ' Only the first error line that matches is used, because each
                                ' match ends in a Return.
                                r = System.Text.RegularExpressions.Regex.Match(ob, ag.co(1280447991))
                                If r.Success Then
                                    With d.lresult
                                        .Compile.Filename = r.Groups(1).Value
                                        .Compile.line = vali(r.Groups(2).Value)
                                        .Compile.Error = r.Groups(4).Value
                                        ob1 = IO.File.ReadAllLines(fn)
                                        Dim cumloc As Integer = If(.Compile.line = 1, 1, 1)
                                        Dim q2 As Integer
                                        For q2 = 0 To .Compile.line - 2
                                            cumloc += ob1(q2).Length + 2
                                        Next
                                        r = System.Text.RegularExpressions.Regex.Match(.Compile.Error, ag.co(1280447956))
                                        If r.Success Then
                                            ' Looks for the quoted token from the message inside
                                            ' the error line, so only that token is marked.
                                            issu = ob1(.Compile.line - 1).IndexOf(r.Groups(1).Value)
                                            If issu > -1 Then
                                                .Compile.ByteStart = cumloc + issu
                                                .Compile.ByteLength = r.Groups(1).Value.Length
                                                ' cumloc is at least 1, so a token that is found
                                                ' always returns here.
                                                If .Compile.ByteStart > 0 Then Return False
                                            End If
                                        End If
                                        ' When the For loop ends, q2 equals line-1, so the whole
                                        ' error line is marked.
                                        .Compile.ByteStart = cumloc
                                        .Compile.ByteLength = ob1(q2).Length
                                        Return False
                                    End With
                                End If
                            Next
                        Catch ex As Exception
                            ' By this point ob1 may hold the source lines read at step 178 rather
                            ' than the error file's lines.
                            d.lresult.Compile.Error = ag.co(1280447943) & If(ob1 Is Nothing, ag.co(1280447504), String.Join(ag.co(1280468884), ob1))
                            Return False
                        End Try
                    End If
                End With
            End Using
        Catch ex As Exception
            d.lresult.Compile.Error = ag.co(1280447512) & bbs
            Return False
        End Try
        ' The output is moved to the name held in ttemp, and any file already there is replaced.
        If IO.File.Exists(spinfile2) Then
            If IO.File.Exists(ttemp) Then
                IO.File.Delete(ttemp)
            End If
            IO.File.Move(spinfile2, ttemp)

            fn = ttemp
            Return True
        End If
        ' No output file was produced, so the translator's console text becomes the error.
        d.lresult.Compile.Error = outtext
        Return False
    End Function
    ''' <summary>
    ''' AndAlso skips the base compile, and leaves didcom unchanged, whenever the conversion fails.
    ''' </summary>
    Public Overrides Function compile(ByRef didcom As Boolean) As Boolean
        Return Convert2Spin() AndAlso MyBase.compile(didcom)
    End Function

    Sub gotError2(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)
        ' This comparison is also true when e.Data is Nothing, so end-of-stream events are
        ' ignored.
        If e.Data = String.Empty Then
            Return
        End If
        outlines.Add(ag.co(1280445685) & e.Data)
        ' Only the first matching line sets the error, because a nonzero line number blocks any
        ' later line.
        If d.lresult.Compile.line = 0 Then
            Dim r As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(e.Data, ag.co(1280447584))
            If r.Success Then
                d.lresult.Compile.Error = r.Groups(2).Value
                ' The reported line number is stored minus 1.
                d.lresult.Compile.line = vali(r.Groups(1).Value) - 1
            End If
        End If
    End Sub
End Class
