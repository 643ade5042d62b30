''' <summary>
''' One scaler setting of a PropScope ADC channel: map turns each of the 1024 ADC readings into a
''' signal level, linear and centred on mid-scale (-1 to +1).
''' </summary>
Public Class scalerc
    Public map(1023) As Double

    Public Sub New()
        For i As Integer = 0 To 1023
            map(i) = (i - 512) / 512
        Next
    End Sub
End Class
