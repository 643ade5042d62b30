' Shows the contents of a device array channel in a form and, depending on whether the device
' exposes handshake channels, either edits and uploads it or receives it in chunks. Picking a
' channel in chsel calls displayDat with that channel's array. If "remote_ch" or "handshake_ch" is
' missing, displayDat copies the array into laster for editing and upload. Otherwise a background
' thread polls those channels and copies each chunk into laster. Every view change, edit or
' received chunk re-renders all arrays in hist into dataT using the view chosen by radio.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Threading
Imports vpwidget

Public Class download
    Dim updatingText As Boolean
    ''' <summary>
    ''' radio is the view being drawn (0 checksum rows, 1 index/value list, 2 hex dump); lastradio
    ''' is the view currently in dataT, so edits are parsed only when that text is the index/value
    ''' list.
    ''' </summary>
    Dim radio%, lastradio%
    ''' <summary>
    ''' The array currently being filled or edited; it is always the last entry of hist.
    ''' </summary>
    Dim laster As ExtData.extArray = New ExtData.extArray(vpwidget.globals.d)
    Dim hist As List(Of ExtData.extArray) = New List(Of ExtData.extArray)
    ''' <summary>
    ''' Separator text for history; histd(k-1) is written before the k-th non-empty entry of hist.
    ''' </summary>
    Dim histd As List(Of String) = New List(Of String)
    Dim lastarray As ExtData.extArray
    Dim saveob As ExtData.extArray
    Dim remchv As vpwidget.extch
    Dim handchv As vpwidget.extch
    ''' <summary>
    ''' Filled in step with chsel.Items, so chsel.SelectedIndex indexes straight into this list.
    ''' </summary>
    Dim lackarray As List(Of ExtData.extArray) = New List(Of ExtData.extArray)
    Dim done As Boolean
    Dim updating As Thread
    Public Sub New()
        Dim i As Int32
        InitializeComponent()
        ' Only channels with an array (arrayC > -1) are listed; setting SelectedIndex fires
        ' chsel_SelectedIndexChanged, which loads the first one.
        For i = 0 To vpwidget.globals.d.dat.ch.Count - 1
            If vpwidget.globals.d.dat.ch(i).arrayC > -1 Then
                lackarray.Add(vpwidget.globals.d.dat.array(vpwidget.globals.d.dat.ch(i).arrayC))
                chsel.Items.Add(vpwidget.globals.d.dat.ch(i).name)
                chsel.SelectedIndex = 0
            End If
        Next
        ' Fires rbut, which sets radio to 0 and renders.
        hexc.Checked = True

    End Sub
    Private Sub download_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles history.CheckedChanged
        ' Turning history off drops older snapshots and keeps only laster; turning it on after a
        ' finished transfer starts a fresh array for the next transfer.
        If Not history.Checked Then
            hist.Clear()
            hist.Add(laster)
            histd.Clear()
        ElseIf done Then
            download_addHist()
        End If
        displayDat(Nothing)
    End Sub
    Private Sub download_addHist()
        ' The new array keeps laster's propPtr, and laster is switched to it, so later chunks fill
        ' the new snapshot while earlier ones stay in hist.
        Dim newh As ExtData.extArray = New ExtData.extArray(vpwidget.globals.d)
        newh.propPtr = laster.propPtr
        hist.Add(newh)
        histd.Add(vpwidget.globals.vbCrLF + "# " + DateTime.Now.ToString("yyyy-MM-dd TTH:mm:ss") + "# " + vpwidget.globals.vbCrLF)
        laster = newh
    End Sub
    Private Sub download_newdata()
        Dim id%
        Dim pos As Int32
        Dim startpos As Int32
        Try
            ' Polls every 100 ms. A positive value on the remote channel is a chunk length in
            ' ints, with the start index on the handshake channel; zero marks the end of the
            ' transfer. Writing -1 back to the remote channel acknowledges either case.
            While vpwidget.globals.extd.running
                id = remchv.getint
                If vpwidget.globals.d.connected Then
                    If id > 0 Then
                        done = False
                        startpos = handchv.getint
                        ' Grows laster to cover the chunk, e.g. startpos 8 and id 4 give at least
                        ' 48 bytes, and data is kept up to index 12 so indices 8..11 can be
                        ' written.
                        laster.len = System.Math.Max(laster.len, (startpos + id) * 4)
                        ReDim Preserve laster.data(laster.len \ 4)
                        For pos = 0 To id - 1
                            ' saveob is the array chosen in chsel and serves as the chunk buffer;
                            ' each chunk is read from its index 0.
                            laster.data(startpos + pos) = saveob.data(pos)
                        Next
                        vpwidget.globals.extd.send(remchv.addr, -1, True)
                        displayDat(Nothing)
                    ElseIf id = 0 Then
                        done = True
                        vpwidget.globals.extd.send(remchv.addr, -1, True)
                        If history.Checked Then
                            download_addHist()
                        End If
                    End If

                End If
                System.Threading.Thread.Sleep(100)
            End While
        Catch ex As Exception
        End Try

    End Sub
    Private Sub displayDat(ByVal newarray As ExtData.extArray)
        Dim s As String
        Dim b As StringBuilder = New StringBuilder()
        Dim elem As Integer
        Dim histpos As Integer
        Dim matched As Match
        Dim rem2 As StringBuilder
        Dim auxchr As Char
        Dim linesize As Integer
        Dim tint As Integer
        Dim checksum As Integer
        ' A non-null array resets hist and chooses the mode; passing Nothing only re-renders and,
        ' if needed, first parses user edits.
        If newarray IsNot Nothing Then
            remchv = vpwidget.globals.d.dat.lookup("remote_ch", False)
            handchv = vpwidget.globals.d.dat.lookup("handshake_ch", False)
            hist.Clear()
            If remchv Is Nothing Or handchv Is Nothing Then
                laster.len = newarray.len
                laster.propPtr = newarray.propPtr
                ReDim laster.data(laster.len \ 4 - 1)
                For elem = 0 To newarray.len \ 4 - 1
                    laster.data(elem) = newarray.data(elem)
                Next
                hist.Add(laster)
                history.Visible = False
                upload.Visible = True
                refreshb.Visible = True
            Else
                history.Visible = True
                upload.Visible = False
                refreshb.Visible = False
                saveob = newarray
                hist.Add(laster)
                ' Only one polling thread runs; an earlier one is aborted before the new one
                ' starts on the new saveob.
                If Not updating Is Nothing Then
                    updating.Abort()
                End If
                updating = New Thread(AddressOf download_newdata)
                updating.Start()
            End If
        Else
            ' updatingText is true here only if dataT_TextChanged saw a user edit, so typed
            ' "index, value" lines are written back into laster. Lines that do not match, or whose
            ' index is outside laster.leni, are ignored.
            If updatingText And upload.Visible AndAlso lastradio = 1 Then
                For Each s In vpwidget.globals.split(dataT.Text, vpwidget.globals.vbCrLF)
                    matched = Regex.Match(s, "^([\da-fA-F]+), ([\da-fA-F]+)$")
                    If matched.Success Then
                        elem = vpwidget.globals.vali(matched.Groups(1).Value)
                        tint = vpwidget.globals.vali(matched.Groups(2).Value)
                        If elem >= 0 And elem < laster.leni Then
                            laster.data(elem) = tint
                        End If
                    End If
                Next
            End If
        End If
        ' Marks the text change below as produced by code, so dataT_TextChanged does not treat it
        ' as an edit.
        updatingText = True
        For Each hmem As ExtData.extArray In hist
            If hmem.len <> 0 Then
                If histpos > 0 Then
                    b.Append(histd(histpos - 1))
                End If
                histpos += 1
                Select Case radio
                    Case 0
                        ' Rounds the length up to whole 16-byte rows, e.g. len 20 gives 16 and
                        ' then 32; the 12 missing bytes are shown as "##".
                        linesize = hmem.len >> 4 << 4
                        If hmem.len > linesize Then linesize += 16
                        For elem = 0 To linesize - 1
                            If elem Mod 16 = 0 Then
                                b.AppendFormat("{0:x3}: ", elem)
                            End If
                            'for aligning
                            If elem < hmem.len Then
                                checksum += hmem.getb(elem)
                                b.AppendFormat("{0} ", hmem.getb(elem))
                            Else
                                b.Append("## ")
                            End If
                            If elem Mod 16 = 15 Then
                                ' Two's-complement checksum of the row's bytes plus 16 plus the
                                ' row start offset. For a row at offset 0 with all-zero bytes it
                                ' is (256 - 16) Mod 256 = 240. Padding bytes are not summed.
                                checksum = (256 - (checksum + 16 + elem - 15) Mod 256) Mod 256
                                b.AppendFormat("{0} ; {1}", checksum, vpwidget.globals.vbCrLF)
                                checksum = 0
                            End If
                        Next
                        b.AppendFormat("{0:x2}, {1:x2}, {2:x2}, {3:x2}", 0, 0, 1, 255)
                    Case 1
                        For elem = 0 To hmem.leni - 1
                            b.AppendFormat("{0}, {1}{2}", elem, hmem.data(elem), vpwidget.globals.vbCrLF)
                        Next
                    Case 2
                        rem2 = New StringBuilder()
                        For elem = 0 To hmem.len - 1
                            auxchr = vpwidget.globals.chr(hmem.getb(elem))
                            If elem Mod 16 = 0 Then
                                b.AppendFormat("{0:x4}: ", elem)
                            End If
                            b.AppendFormat("{0:x2} ", hmem.getb(elem))
                            If elem Mod 2 = 1 Then
                                b.Append("  ")
                            End If
                            ' Letters, digits, punctuation and spaces go into the side column;
                            ' every other byte is shown as ".".
                            rem2.Append(If(Char.IsLetterOrDigit(auxchr) Or Char.IsPunctuation(auxchr) Or auxchr = " "c, CStr(auxchr), "."))
                            If elem Mod 16 = 15 Then
                                b.AppendFormat(" : '{0}' {1}", rem2, vpwidget.globals.vbCrLF)
                                rem2 = New StringBuilder()
                            End If
                        Next
                End Select
            End If
        Next
        dataT.Text = b.ToString()
        updatingText = False
        lastradio = radio
    End Sub
    Private Sub rbut(ByVal sender As Object, ByVal e As System.EventArgs) Handles rawc.CheckedChanged, hexc.CheckedChanged, intc.CheckedChanged
        ' The last checked button wins, so rawc outranks intc, which outranks hexc.
        If hexc.Checked Then
            radio = 0
        End If
        If intc.Checked Then
            radio = 1
        End If
        If rawc.Checked Then
            radio = 2
        End If
        displayDat(Nothing)
    End Sub

    Private Sub chsel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chsel.SelectedIndexChanged, refreshb.Click
        ' Also runs on refreshb clicks, reloading the selected array and discarding unsent edits.
        displayDat(If(chsel.SelectedIndex = -1, Nothing, lackarray(chsel.SelectedIndex)))
    End Sub
    Private Sub copyB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles copyB.Click
        vpwidget.globals.extd.setclipboardtxt(dataT.Text)
    End Sub

    Private Sub saveB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveB.Click
        Using svfd As SaveFileDialog = New SaveFileDialog()
            If svfd.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            ' In the raw view the file holds the bytes of every array in hist, one after another;
            ' the other views save the displayed text.
            If radio = 2 Then
                Dim summ As Int32
                For Each a As ExtData.extArray In hist
                    summ += a.len
                Next
                Dim b(summ - 1) As Byte
                summ = 0
                For Each a As ExtData.extArray In hist
                    For i = 0 To a.len - 1
                        b(summ) = CByte(a.getb(i))
                        summ += 1
                    Next
                Next
                File.WriteAllBytes(svfd.FileName, b)
            Else
                File.WriteAllText(svfd.FileName, dataT.Text)
            End If
        End Using
    End Sub

    Private Sub dataT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataT.TextChanged
        ' Edits outside the index/value view cannot be parsed, so the user is warned; in that
        ' view, setting updatingText records a pending edit for displayDat.
        If radio <> 1 And Not (updatingText) And upload.Visible Then
            vpwidget.globals.extd.msg("change not saved; refresh required", "status")
        Else
            updatingText = True
        End If
    End Sub

    Private Sub upload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upload.Click
        Dim i As Int32
        Dim tbytes() As Byte
        ' Parses pending edits into laster first, so the upload sends what is on screen.
        displayDat(Nothing)
        ReDim tbytes(laster.len)
        For i = 0 To laster.len - 1
            tbytes(i) = CByte(laster.getb(i))
        Next
        vpwidget.globals.extd.send(laster.propPtr, tbytes, laster.len, True, True)
    End Sub
    Private Sub downd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stops the polling thread so it does not keep running after the form closes.
        If updating IsNot Nothing Then
            updating.Abort()
        End If
    End Sub

End Class
