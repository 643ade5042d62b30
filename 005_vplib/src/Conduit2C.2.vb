Imports vpwidget

Partial Public Class Conduit2C
    ''' <summary>
    ''' The variables section: cfg.varlen bytes copied to the start of the current interval row of
    ''' vals, where the variables come before the array values; pstart moves past it.
    ''' </summary>
    Private Sub readvars(ByRef pstart As Integer)
        copy(pstart, myd.dat.vals, myd.dat.nowintidx * 4, myd.cfg.varlen)
        pstart += myd.cfg.varlen
    End Sub
End Class
