''' <summary>
''' Holds a 601-byte table, of which load fills the first 600 entries from one column of a tab- or
''' comma-separated file in the data directory, and save writes the table back out. The file
''' extension picks the separator. Load rescales the values to 0–255 only when any fall outside that
''' range. It also resamples any input length of three or more values to 600 points.
''' </summary>
Public Class generator
    Implements vpwidget.ExtData.doer
    ''' <summary>Key of the running generator in extd.obj.</summary>
    Public Const typeObj As String = "vp"
    Public genfile As String
    Public b(600) As Byte
    Function dothis(ByVal x As Integer, Optional ByVal y As Object = Nothing) As Integer Implements vpwidget.ExtData.doer.dothis
        Return 0
    End Function
    Sub save(ByVal f As String)
        If f = String.Empty Then Return
        Dim ext As String
        Dim extd As vpwidget.ExtData = vpwidget.globals.extd
        genfile = f
        ' The extension is the text after the last dot, lowercased, so "wave.SCSV" gives "scsv". A
        ' name with no dot yields the whole name.
        ext = genfile.Substring(genfile.LastIndexOf(".") + 1).ToLower
        ' Any other extension writes nothing, though genfile has already been replaced.
        Select Case ext
            Case "csv"
                fileio.savecsvgen(extd.makeFileLong(extd.datadir, genfile), vpwidget.globals.vbtab, b)
            Case "scsv"
                fileio.savecsvgen(extd.makeFileLong(extd.datadir, genfile), ","c, b)
        End Select

        extd = Nothing
    End Sub
    Sub load(ByVal f As String)
        If f = String.Empty Then Return
        genfile = f

        Dim count As Integer

        Dim extd As vpwidget.ExtData = vpwidget.globals.extd
        Try
            Dim lx As New List(Of Double), min, max, v As Double
            Dim i, n As Integer
            Dim ext As String
            ext = genfile.Substring(genfile.LastIndexOf(".") + 1).ToLower
            Select Case ext
                Case "csv"
                    fileio.opencsvgen(extd.makeFileLong(extd.datadir, genfile), vpwidget.globals.vbtab, 1, lx)
                Case "scsv"
                    fileio.opencsvgen(extd.makeFileLong(extd.datadir, genfile), ","c, 1, lx)
            End Select

            ' count is the last index, not the number of values, so fewer than three values are
            ' rejected.
            count = lx.Count - 1
            If count < 2 Then
                extd.msg("Not enough data here.", "Load Generator")
                Return
            End If
            min = lx(0)
            max = lx(0)
            For i = 0 To count
                v = lx(i)
                If (v < min) Then min = v
                If (v > max) Then max = v
            Next
            ' With values -10 to 30, max becomes 40, and the value 10 maps to (20/40)*255 = 127.5,
            ' which CByte rounds to 128.
            If min < 0 Or max > 255 Then
                max -= min
                For i = 0 To 599
                    ' Each entry takes the nearest sample: i=0 gives the first value and i=599 the
                    ' last. With count 2, i=300 gives 1.0017, which becomes index 1.
                    n = CInt((i / 599) * count)
                    b(i) = CByte(((lx(n) - min) / max) * 255)
                Next
            Else
                For i = 0 To 599
                    n = CInt((i / 599) * count)
                    b(i) = CByte(lx(n))
                Next
            End If

        Catch ex As Exception
            ' Entries written before the failure stay in b.
            extd.msg("Load Generator failed: " & ex.Message, "Load Generator")
        End Try

        extd = Nothing
    End Sub
End Class
