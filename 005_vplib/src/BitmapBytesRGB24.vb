Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' The pixels of a bitmap as 24-bit RGB bytes: LockBitmap copies them out into ImageBytes, and
''' UnlockBitmap writes ImageBytes back and releases the bitmap.
''' </summary>
Public Class BitmapBytesRGB24
    Public ImageBytes As Byte()
    Private ReadOnly bm As Bitmap
    Private data As BitmapData

    Public Sub New(ByVal bm As Bitmap)
        Me.bm = bm
    End Sub

    Public Sub LockBitmap()
        data = bm.LockBits(New Rectangle(0, 0, bm.Width, bm.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        Dim n As Integer = data.Stride * bm.Height
        If ImageBytes Is Nothing OrElse ImageBytes.Length <> n Then ReDim ImageBytes(n - 1)
        Marshal.Copy(data.Scan0, ImageBytes, 0, n)
    End Sub

    Public Sub UnlockBitmap()
        If data Is Nothing Then Return
        Marshal.Copy(ImageBytes, 0, data.Scan0, ImageBytes.Length)
        bm.UnlockBits(data)
        data = Nothing
    End Sub
End Class
