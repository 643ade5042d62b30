' The other names the code reaches the one settings instance by: each returns My.MySettings.Default.
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("vplib.Tests")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("dotnetClient.Tests")>
Namespace My
    <HideModuleName()> Friend Module SettingsRoutes
        Friend ReadOnly Property sMy() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

    Friend NotInheritable Class sTxtC
        ''' <summary>
        ''' Separator between groups of four digits, written as Spin writes them (%1011_0110, $FF_FF).
        ''' </summary>
        Friend Const theComma As String = "_"
    End Class
End Namespace

Friend Module SettingsRoutes
    Friend ReadOnly Property cb() As My.MySettings
        Get
            Return My.MySettings.Default
        End Get
    End Property
    Friend ReadOnly Property sets() As My.MySettings
        Get
            Return My.MySettings.Default
        End Get
    End Property
    Friend ReadOnly Property pd() As My.MySettings
        Get
            Return My.MySettings.Default
        End Get
    End Property
    Friend Function getset() As My.MySettings
        Return My.MySettings.Default
    End Function
End Module

Friend NotInheritable Class Settings1
    Friend Shared ReadOnly Property defaultValue() As My.MySettings
        Get
            Return My.MySettings.Default
        End Get
    End Property
End Class

Friend NotInheritable Class ae
    Friend Shared ReadOnly Property cb() As My.MySettings
        Get
            Return My.MySettings.Default
        End Get
    End Property
End Class
