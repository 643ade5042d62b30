''' <summary>
''' One scaler setting of a PropScope ADC channel: map turns each of the 1024 ADC readings into a
''' signal level. It is linear: zero is the reading for 0 and scale the level per count. Until
''' init reads the calibration it spans -1 to +1 centred on mid-scale.
''' </summary>
Public Class scalerc
    Public map(1023) As Double
    Public id As Integer
    Public zero As Double = 512
    Public scale As Double = 1 / 512

    Public Sub New()
        fill()
    End Sub

    ''' <summary>
    ''' From the calibration bytes: 16-bit readings at lo and hi taken span apart, and at z the
    ''' reading for 0.
    ''' </summary>
    Public Sub init(ByVal id As Integer, ByVal cal As Byte(), ByVal span As Double, ByVal lo As Integer, ByVal hi As Integer, ByVal z As Integer)
        Me.id = id
        Dim l As Integer = word(cal, lo), h As Integer = word(cal, hi)
        If h <> l Then scale = span / (h - l)
        zero = word(cal, z)
        fill()
    End Sub

    ''' <summary>
    ''' A setting that chains two gain stages: the gain of a over b's, times c's.
    ''' </summary>
    Public Sub init(ByVal id As Integer, ByVal a As scalerc, ByVal b As scalerc, ByVal c As scalerc)
        Me.id = id
        zero = a.zero
        scale = a.scale * b.scale / c.scale
        fill()
    End Sub

    Private Shared Function word(ByVal cal As Byte(), ByVal i As Integer) As Integer
        Return cal(i) Or (CInt(cal(i + 1)) << 8)
    End Function

    Private Sub fill()
        For i As Integer = 0 To 1023
            map(i) = (i - zero) * scale
        Next
    End Sub
End Class
