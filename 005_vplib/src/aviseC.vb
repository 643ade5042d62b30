' Parses a request made of a mode and an underscore-separated item string into a list of data
' sources, then renders their current values on demand. init resolves the mode against
' aviseTables.modes and may read a trigger channel and value. It maps each remaining token to a
' channel, an array element or an aviseTables.navereq entry, stored in order in instr. result
' walks instr and emits the values as separator-joined text (formats 1 and 11) or as a byte buffer
' of 4-byte values and raw array bytes (format 12). init must run before result, since result only
' reads instr and the data in d.dat.
Imports vpwidget.globals

Public Class aviseC
    ''' <summary>
    ''' Index into aviseTables.modes; init may replace it with a mode named by the item's first
    ''' token.
    ''' </summary>
    Public mode As Integer
    Public trigCh As vpwidget.extch
    ''' <summary>
    ''' Trigger channel, trigger value and the channel's value at init time; set only when the mode
    ''' index is above 1.
    ''' </summary>
    Public trigV, oldv As Double


    ''' <summary>
    ''' One output entry: il is a channel index from lookupInt, or -10 minus the navereq index for
    ''' table entries; idx is an array element index, or -1 for the whole array or value.
    ''' </summary>
    Private NotInheritable Class ar
        Public il As Integer
        Public idx As Integer
        Sub New(ByVal il As Integer, ByVal idx As Integer)
            Me.il = il
            Me.idx = idx
        End Sub
    End Class
    Dim instr As New List(Of ar)

    Public topic, item As String
    Public Function init(ByVal nmode As String, ByVal nitem As String) As String
        topic = nmode

        item = nitem
        mode = Array.IndexOf(aviseTables.modes, nmode.ToLower)
        If mode = -1 Then
            Return String.Format("unknown mode {0}, use one of: {1}", nmode, joind(aviseTables.modes, ", "))
        End If

        Dim lstr As String = nitem
        Dim io As Integer
        ' Any exception, e.g. from a missing trigger value token, is reported as a message instead
        ' of being thrown.
        Try
            If mode = 0 Then
                ' In mode 0, an item starting with a mode name whose index is above 1 switches to
                ' that mode, and parsing then starts after that token.
                Dim m As Integer = Array.IndexOf(aviseTables.modes, lstr.Split("_"c)(0).ToLower)
                If m > 1 Then
                    mode = m
                    io = 1
                End If

            End If

            ' The two tokens after the mode are the trigger channel name and its value; e.g. item
            ' "x_ch_5_a" under mode 0, where "x" names such a mode, sets trigCh from "ch" and
            ' trigV to 5, and leaves "a" as the first data token.
            If mode > 1 Then
                Dim ll As String() = lstr.Split("_"c)
                trigV = val((ll(io + 1)))
                trigCh = d.dat.lookup(ll(io), False)
                io += 2
                oldv = trigCh.getdbl()

            End If


            For i As Integer = io To lstr.Split("_"c).Length - 1
                Dim ilx As Integer = -1
                Dim idx As Integer = -1
                ' The i + 2 check requires at least one token after "r".
                If lstr.Split("_"c)(i) = "av" AndAlso i + 2 < lstr.Split("_"c).Length AndAlso lstr.Split("_"c)(i + 1) = "r" Then
                    ' A table request spans several tokens, e.g. "av", "r", "x" form "av_r_x".
                    Dim nm As String = "av_r"
                    Dim j As Integer = i + 1
                    ' Appends tokens from i + 2 on until the joined name is in navereq or the last
                    ' token is used; i then skips every consumed token.
                    Do
                        j += 1
                        nm &= "_" & lstr.Split("_"c)(j)
                    Loop Until aviseTables.navereq.IndexOf(nm) > -1 OrElse j = lstr.Split("_"c).Length - 1
                    ' Index 0 gives -10 and index 2 gives -12, which result treats specially; a
                    ' name never found gives IndexOf -1 and so -9, which is rejected below.
                    ilx = -10 - aviseTables.navereq.IndexOf(nm)
                    i = j
                Else
                    ' A token like "name[3]" selects element 3 of the named channel; a plain token
                    ' selects the channel as a whole with idx -1.
                    Dim stri As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(lstr.Split("_"c)(i), "([a-zA-Z0-9]*)\[([0-9]*)\]")
                    If stri.Success Then
                        ilx = d.dat.lookupInt(stri.Groups(1).Value)
                        idx = vali(stri.Groups(2).Value)
                    Else
                        ilx = d.dat.lookupInt(lstr.Split("_"c)(i))
                    End If
                End If

                If (ilx = -1) Or (ilx = -9) Then
                    Return "ilx not found:" & lstr.Split("_"c)(i)

                End If
                instr.Add(New ar(ilx, idx))
            Next

        Catch ex As Exception
            Return String.Format("{0} cannot added to ilx", nitem)

        End Try
        ' Nothing signals success; every failure path returns a message text.
        Return Nothing
    End Function

    Public Function result(ByVal fmt As Integer) As Byte()
        Dim len As Integer
        Try
            ' Formats 1 and 11 put navevals(0) after each value, then overwrite the last character
            ' with NUL so the trailing separator becomes the terminator; with no entries the text
            ' "empty" becomes "empt" plus NUL.
            Select Case fmt
                Case 1
                    Dim sb As New System.Text.StringBuilder
                    For Each ar As ar In instr

                        ' -12 outputs aviseTables.getns; other negative entries output the
                        ' navevals text at -10 - il, e.g. -11 gives navevals(1).
                        If ar.il = -12 Then
                            sb.Append(aviseTables.getns & aviseTables.navevals(0))
                        ElseIf ar.il < 0 Then
                            sb.Append(aviseTables.navevals(-10 - ar.il) & aviseTables.navevals(0))
                        Else
                            Dim ch As vpwidget.extch = d.dat.ch(ar.il)

                            ' Array channels print one element when idx is set, otherwise every
                            ' element.
                            If ch.arrayC > -1 Then
                                If ar.idx > -1 Then
                                    sb.Append(d.dat.array(ch.arrayC).data(ar.idx).ToString & aviseTables.navevals(0))
                                Else
                                    For i As Integer = 0 To d.dat.array(ch.arrayC).data.Length - 1
                                        sb.Append(d.dat.array(ch.arrayC).data(i).ToString & aviseTables.navevals(0))
                                    Next

                                End If
                            Else
                                ' A channel whose decoding channel has an array prints each array
                                ' value through decode, unless a single element was asked for;
                                ' extd.mode 1 also passes values through ch.div.
                                If ch.decCh IsNot Nothing AndAlso ch.decCh.arrayC > -1 AndAlso ar.idx <= -1 Then
                                    For i As Integer = 0 To d.dat.array(ch.decCh.arrayC).data.Length - 1
                                        sb.Append(If(extd.mode <> 1, ch.decode(d.dat.array(ch.decCh.arrayC).data(i)).ToString, ch.div(ch.decode(d.dat.array(ch.decCh.arrayC).data(i))).ToString) & aviseTables.navevals(0))
                                    Next
                                Else
                                    sb.Append(If(extd.mode <> 1, ch.getdbl.ToString, ch.div(ch.getdbl).ToString) & aviseTables.navevals(0))
                                End If

                            End If
                        End If
                    Next
                    If sb.Length = 0 Then sb.Append("empty")
                    sb(sb.Length - 1) = Convert.ToChar(0)

                    Return System.Text.Encoding.ASCII.GetBytes(sb.ToString)

                ' Same walk as format 1, but every value is formatted by ch.tostr and ch.div is
                ' not applied.
                Case 11
                    Dim sb As New System.Text.StringBuilder
                    For Each ar As ar In instr
                        If ar.il = -12 Then
                            sb.Append(aviseTables.getns & aviseTables.navevals(0))
                        ElseIf ar.il < 0 Then
                            sb.Append(aviseTables.navevals(-10 - ar.il) & aviseTables.navevals(0))
                        Else
                            Dim ch As vpwidget.extch = d.dat.ch(ar.il)

                            If ch.arrayC > -1 Then
                                If ar.idx > -1 Then

                                    sb.Append((ch.tostr(d.dat.array(ch.arrayC).data(ar.idx))) & aviseTables.navevals(0))
                                Else
                                    For i As Integer = 0 To d.dat.array(ch.arrayC).data.Length - 1
                                        sb.Append((ch.tostr(d.dat.array(ch.arrayC).data(i))) & aviseTables.navevals(0))
                                    Next

                                End If

                            Else

                                If ch.decCh IsNot Nothing AndAlso ch.decCh.arrayC > -1 AndAlso ar.idx <= -1 Then
                                    For i As Integer = 0 To d.dat.array(ch.decCh.arrayC).data.Length - 1
                                        sb.Append((ch.tostr(ch.decode(d.dat.array(ch.decCh.arrayC).data(i)))) & aviseTables.navevals(0))
                                    Next
                                Else

                                    sb.Append((ch.tostr(ch.getdbl)) & aviseTables.navevals(0))
                                End If
                            End If
                        End If

                    Next

                    If sb.Length = 0 Then sb.Append("empty")
                    sb(sb.Length - 1) = Convert.ToChar(0)

                    Return System.Text.Encoding.ASCII.GetBytes(sb.ToString)
                ' The first pass sizes the buffer: 4 bytes per table entry or single value, and
                ' the array's len for a whole array, including a decoding channel's array.
                Case 12
                    For Each ar As ar In instr
                        If ar.il < 0 Then
                            len += 4
                        Else
                            Dim ch As vpwidget.extch = d.dat.ch(ar.il)
                            If ch.arrayC > -1 And ar.idx = -1 Then
                                len += d.dat.array(ch.arrayC).len
                            ElseIf ch.decCh IsNot Nothing AndAlso ch.decCh.arrayC > -1 AndAlso ar.idx = -1 Then
                                len += d.dat.array(ch.decCh.arrayC).len
                            Else
                                len += 4
                            End If
                        End If
                    Next
                    Dim ires(len - 1) As Byte
                    Dim x, dum As Integer
                    x = 0
                    ' The second pass fills the buffer in the same order; array entries write
                    ' their own bytes and skip the shared 4-byte write at the end of the loop.
                    For Each ar As ar In instr

                        If ar.il = -12 Then
                            dum = aviseTables.getns
                        ElseIf ar.il < 0 Then
                            dum = vali(aviseTables.navevals(-10 - ar.il))
                        Else
                            Dim ch As vpwidget.extch = d.dat.ch(ar.il)

                            If ch.arrayC > -1 Then
                                If ar.idx = -1 Then
                                    Dim arr As vpwidget.ExtData.extArray = d.dat.array(ch.arrayC)
                                    Buffer.BlockCopy(arr.data, 0, ires, x, arr.len)
                                    x += arr.len
                                    Continue For
                                Else
                                    ' idx * 4 is a byte offset, so element 3 starts at byte 12 and
                                    ' four bytes are copied.
                                    Buffer.BlockCopy(d.dat.array(ch.arrayC).data, ar.idx * 4, ires, x, 4)
                                    x += 4
                                    Continue For

                                End If
                            Else
                                If ch.decCh IsNot Nothing AndAlso ch.decCh.arrayC > -1 Then
                                    If ar.idx = -1 Then
                                        Dim arr As vpwidget.ExtData.extArray = d.dat.array(ch.decCh.arrayC)
                                        For i As Integer = 0 To arr.leni - 1
                                            ' Decoded array values are scaled by 1000 after ch.div
                                            ' and stored as integers.
                                            dum = ch.div(ch.decode(arr.data(i))) * 1000
                                            ires(x) = dum And &HFF
                                            ires(x + 1) = (dum >> 8) And &HFF
                                            ires(x + 2) = (dum >> 16) And &HFF
                                            ires(x + 3) = (dum >> 24) And &HFF

                                            x += 4
                                        Next
                                        Continue For
                                    Else
                                        dum = ch.getint
                                    End If
                                Else
                                    dum = ch.getint
                                End If

                            End If

                        End If
                        ' Lowest byte first, e.g. 258 gives bytes 2, 1, 0, 0.
                        ires(x) = dum And &HFF
                        ires(x + 1) = (dum >> 8) And &HFF
                        ires(x + 2) = (dum >> 16) And &HFF
                        ires(x + 3) = (dum >> 24) And &HFF
                        x += 4

                    Next
                    Return ires
                ' These formats and any other fall through to "Not Available" with a NUL
                ' terminator.
                Case 2, 4, 5, 6, 7, 8, 9, 10
                Case Else
            End Select

            Return System.Text.Encoding.ASCII.GetBytes("Not Available" & System.Convert.ToChar(0))
        Catch ex As Exception
            ' Errors come back as the exception text with a NUL terminator rather than being
            ' thrown.
            Return System.Text.Encoding.ASCII.GetBytes(ex.Message & System.Convert.ToChar(0))
        End Try
    End Function

    Public Function do1() As String
        ' Builds 24001 bytes cycling through 1 to 255 (i = 255 gives 1 again), ends them with a 0
        ' byte, and maps each byte to one character through ISO-8859-1.
        Dim aa(24000) As Byte
        For i As Integer = 0 To 24000
            aa(i) = (i Mod 255) + 1
        Next

        aa(24000) = 0

        Return System.Text.Encoding.GetEncoding("iso-8859-1").GetString(aa)
    End Function
End Class
