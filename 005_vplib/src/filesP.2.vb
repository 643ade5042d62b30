Partial Public Class filesP
    ''' <summary>
    ''' The settings, where the firmware folders are kept.
    ''' </summary>
    Private ReadOnly Property E() As My.MySettings
        Get
            Return My.MySettings.Default
        End Get
    End Property
End Class
