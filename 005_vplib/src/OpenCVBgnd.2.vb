Imports vpwidget.globals

Partial Public Class OpenCVBgnd
    ''' <summary>
    ''' A low-resolution TV frame (120 x 100, 4-bit grey) shown at full size: each pixel fills
    ''' 2 x 2 of the 240 x 200 image.
    ''' </summary>
    Public Shared Sub do4LoFrame(ByVal propf As propImage)
        Dim pix As Byte
        Dim pp As Integer
        With propf
            .width = 240
            .height = 200
            .hascol = False
            .hashsv = False
            For q As Integer = 0 To 199
                For qq As Integer = 0 To 239
                    pix = picv(extd.tv.get4bit((q \ 2) * 120 + qq \ 2))
                    .rowd(q).cold(qq).r = pix
                    pp = (q * 240 + qq) * 3
                    .id(pp) = pix
                    .id(pp + 1) = pix
                    .id(pp + 2) = pix
                Next
            Next
        End With
    End Sub
End Class
