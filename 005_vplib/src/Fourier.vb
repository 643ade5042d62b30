''' <summary>
''' Spectral routines that work on 1-based arrays of interleaved real and imaginary values. four1
''' does an in-place complex FFT: it reorders the points by bit reversal and then runs butterfly
''' passes. realft wraps four1 to transform real data packed as half as many complex points. db
''' reduces a transformed array to one value per bin. The transforms never touch element 0, and the
''' bit-reversal and pass loops assume the point count is a power of two.
''' </summary>
Module Fourier

    Public Function db(ByVal a() As Double, ByVal n_pts_four As Integer, ByVal magnitude As Boolean) As Double

        Dim i As Integer
        Dim te As Double
        Dim k As Integer
        Dim n2 As Integer
        ' Every output is divided by n2, half the point count. For example, the pair (3,4) with
        ' n_pts_four = 8 gives 5/4 = 1.25, or 10*log10(5)/4 ≈ 1.75 when magnitude is True.
        n2 = n_pts_four \ 2
        ' Pairs are read from index k = 2i+1, which is always ahead of the write position i, so
        ' packing in place never overwrites a pair still to be read. The array needs at least
        ' 2*n_pts_four+1 elements.
        k = 1
        If magnitude = True Then
            For i = 0 To n_pts_four - 1
                ' A zero pair gives Log10(0), which is negative infinity.
                a(i) = 10 * Math.Log10(Math.Sqrt(a(k) ^ 2 + a(k + 1) ^ 2)) / n2
                k = k + 2
            Next
        Else
            For i = 0 To n_pts_four - 1
                a(i) = Math.Sqrt(a(k) ^ 2 + a(k + 1) ^ 2) / n2

                k = k + 2
            Next
        End If

        db = te
    End Function


    Public Sub four1(ByVal datav() As Double, ByVal nn As Integer, ByVal isign As Integer)

        'FFT
        Dim WR As Double
        Dim WI As Double
        Dim WPR As Double
        Dim WPI As Double
        Dim WTEMP As Double
        Dim theta As Double

        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i2rev As Integer
        Dim istep As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim l As Integer
        Dim MMaxx As Integer
        Dim N As Integer
        Dim tempi As Double
        Dim tempr As Double

        ' N counts doubles, two per complex point, and j tracks the bit-reversed partner of i on
        ' the same 1-based interleaved scale.
        N = nn << 1
        j = 1
        For i = 1 To N - 1 Step 2

            ' Swapping only when j > i exchanges each pair once. For nn = 4 the points end up in
            ' the order 0,2,1,3, with elements 3..4 swapped with 5..6.
            If j > i Then
                tempr = datav(j)
                tempi = datav(j + 1)
                datav(j) = datav(i)
                datav(j + 1) = datav(i + 1)
                datav(i) = tempr
                datav(i + 1) = tempi
            End If
            ' This adds one to j in reversed bit order: it clears set bits from the top while m
            ' halves, then sets the first clear bit.
            m = nn
            While (m >= 2) And (j > m)
                j = j - m
                m = m >> 1
            End While
            j = j + m
        Next i


        'FFT
        ' Here begins the Danielson-Lanczos section of the routine.
        ' Outer loop executed log2 nn times.
        '

        MMaxx = 2
        ' MMaxx is twice the length of the sub-transforms combined so far. It grows 2, 4, 8, ...
        ' until it reaches N, which gives log2(nn) passes.
        While (N > MMaxx)

            'CALCULATION OF TRIGONOMETRIC FUNCTION
            Dim istep1 As Integer = MMaxx << 1
            ' 6.28318530717959 is 2π, and isign sets the sign of the exponent. Nothing scales the
            ' result, so an inverse call returns nn times the input.
            theta = isign * (6.28318530717959 / MMaxx)
            Dim wtemp1 As Double = Math.Sin(0.5 * theta)
            ' WPR = -2sin²(θ/2) = cos θ − 1 and WPI = sin θ. The update at the end of each m step
            ' therefore multiplies (WR, WI) by e^(iθ) by adding small increments, which keeps more
            ' precision than multiplying by cos θ directly.
            WPR = -2 * wtemp1 * wtemp1
            WPI = Math.Sin(theta)
            WR = 1.0
            WI = 0.0

            ' Here are the two nested inner loops.

            For m = 1 To MMaxx - 1 Step 2
                'go through amplitude

                For l = m To N Step istep1
                    'go through time
                    i = l + MMaxx
                    ' The twiddled point at i is both subtracted from and added to the point at l,
                    ' so one complex multiply serves both outputs.
                    tempr = WR * datav(i) - WI * datav(i + 1)
                    tempi = WR * datav(i + 1) + WI * datav(i)
                    datav(i) = datav(l) - tempr
                    datav(i + 1) = datav(l + 1) - tempi
                    datav(l) = datav(l) + tempr
                    datav(l + 1) = datav(l + 1) + tempi
                Next l

                wtemp1 = WR
                WR = WR * WPR - WI * WPI + WR
                WI = WI * WPR + wtemp1 * WPI + WI
            Next m

            ' Trigonometric recurrence
            MMaxx = istep1
        End While
        'motorino della fft
    End Sub
    Public Sub realft(ByVal datav() As Double, ByVal nn As Integer, ByVal isign As Integer)

        Dim c1 As Double = 0.5
        Dim f1 As Double
        Dim f2 As Double
        Dim theta As Double
        Dim h1r As Double
        Dim h1i As Double
        Dim h2r As Double
        Dim h2i As Double
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim N As Integer

        ' theta is π divided by nn/2, the number of complex points, so nn = 8 gives π/4.
        theta = Math.PI / (Convert.ToSingle(nn >> 1))

        ' The two directions mirror each other. Forward runs the complex FFT first and then
        ' separates the interleaved halves; inverse merges the halves first and runs the inverse
        ' FFT last.
        If isign = 1 Then
            'forward
            f1 = -0.5
            four1(datav, nn >> 1, 1)
        Else
            ' The inverse path applies no 1/nn scaling, so a forward transform followed by an
            ' inverse one returns the input multiplied by nn/2.
            f1 = 0.5
            theta = -theta
        End If

        Dim WR As Double
        Dim WI As Double
        Dim WPR As Double
        Dim WPI As Double
        Dim WTEMP As Double
        Dim wtemp1 As Double


        'build trig. recurrence relation to take sin and cos

        wtemp1 = Math.Sin(0.5 * theta)
        ' WPR is cos θ − 1 and WPI is sin θ. Starting (WR, WI) at (cos θ, sin θ) matches a loop
        ' that begins at i = 2, the first bin after zero frequency.
        WPR = -2.0 * wtemp1 * wtemp1

        WPI = Math.Sin(theta)
        'store recurrence relation
        WR = 1.0 + WPR
        WI = WPI
        ' N = nn + 3 makes i3 the mirror of i1. For nn = 8 and i = 2, elements 3,4 pair with
        ' elements 7,8.
        N = nn + 3

        ' The loop only runs to nn/4 because each step fills both a bin and its mirror.
        For i = 2 To (nn >> 2)
            'calculate from 0 to pi/2 in increments of 1/2theta
            i1 = 2 * i - 1
            i2 = i1 + 1
            i3 = N - i2
            i4 = i3 + 1
            h1r = c1 * (datav(i1) + datav(i3))
            h1i = c1 * (datav(i2) - datav(i4))
            h2r = -f1 * (datav(i2) + datav(i4))
            h2i = f1 * (datav(i1) - datav(i3))

            'take complex incremental
            datav(i1) = h1r + WR * h2r - WI * h2i
            datav(i2) = h1i + WR * h2i + WI * h2r
            datav(i3) = h1r - WR * h2r + WI * h2i
            datav(i4) = -h1i + WR * h2i + WI * h2r

            'Recurrence depends on previous calculation for each amplitude and phase

            'store recurrence relation
            wtemp1 = WR
            WR = WR * WPR - WI * WPI + WR
            WI = WI * WPR + wtemp1 * WPI + WI

        Next

        ' Elements 1 and 2 hold the zero-frequency and highest-frequency terms, which are both
        ' real and so share one pair. Forward takes their sum and difference; inverse does the
        ' same and halves the results.
        If isign = 1 Then
            h1r = datav(1)
            datav(1) = h1r + datav(2)
            datav(2) = h1r - datav(2)
        Else
            h1r = datav(1)
            datav(1) = c1 * (h1r + datav(2))
            datav(2) = c1 * (h1r - datav(2))
            'inverse four1 FFT code
            four1(datav, nn >> 1, -1)
        End If

    End Sub


End Module
