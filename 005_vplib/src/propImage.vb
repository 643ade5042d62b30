''' <summary>
''' Keeps a fixed 240 by 200 image as 8-bit, 3-channel pixels in the byte array id, which the
''' constructor pins and describes with an IplImage header: widthStep 720 is 240 pixels times 3
''' bytes, and imageSize 144000 is 200 rows of 720. The header is pinned too, so intptr gives native
''' code a stable address until free releases both handles. rowd holds per-row, per-pixel values,
''' with cold allocated for rows 0 to 199 only; getval(X, y) reads rowd(y).cold(X) and formats just
''' r unless hascol is set, then r, g and b.
''' </summary>
Public Class propImage
    Structure rowdata
        Structure coldata
            Dim ci As Integer
            Dim cq As Integer
            Dim i As Integer
            Dim q As Integer
            Dim l As Integer
            Dim s As Integer
            Dim pd As Integer
            Dim r As Byte
            Dim g As Byte
            Dim b As Byte
        End Structure
        Dim bi As Integer
        Dim bq As Integer
        Dim cold() As coldata
    End Structure
    Private inimg As IplImage
    Public ihandle As Runtime.InteropServices.GCHandle
    Public dhandle As Runtime.InteropServices.GCHandle
    Public width As Integer
    Public height As Integer
    Public id(143999 + 1) As Byte
    Public rowd(200) As rowdata
    Public hascol As Boolean
    Public hashsv As Boolean
    Public bm_bytes As BitmapBytesRGB24
    Public bm As New Bitmap(240, 200)

    Public Sub New()
        For i As Integer = 0 To 199
            ReDim rowd(i).cold(240)
        Next
        bm_bytes = New BitmapBytesRGB24(bm)
        dhandle = Runtime.InteropServices.GCHandle.Alloc(id, Runtime.InteropServices.GCHandleType.Pinned)
        With inimg
            .align = 4
            .channelSeq = 1
            .colorModel = 1
            .depth = 8
            .height = 200
            .imagedata = dhandle.AddrOfPinnedObject()
            .imageDataOrigin = dhandle.AddrOfPinnedObject()
            .imageSize = 144000
            .nChannels = 3
            .nSize = 112
            .width = 240
            .widthStep = 720
        End With
        ihandle = Runtime.InteropServices.GCHandle.Alloc(inimg, Runtime.InteropServices.GCHandleType.Pinned)
    End Sub
    Public Function getval(ByVal X As Integer, ByVal y As Integer) As String
        Dim i As Integer = y
        Dim j As Integer = X
        If Not hascol Then _
            Return String.Format(ag.co(1280486690), rowd(i).cold(j).r)
        Return String.Format(ag.co(1280486702), rowd(i).cold(j).r, rowd(i).cold(j).g, rowd(i).cold(j).b)
    End Function
    Public Function intptr() As IntPtr
        Return ihandle.AddrOfPinnedObject
    End Function
    Public Sub free()
        ihandle.Free()
        dhandle.Free()
    End Sub
End Class
