' A connection whose open always succeeds and whose Send does nothing; havecfg builds the
' configuration from the asebaC variable list, InitStream marks streaming as started before
' initdata, and Close stops the asebaC run.
Imports vpwidget
Public Class conAsebaC
    Inherits vpwidget.ComlinkC
    Dim npub As Integer
    Public Overrides Function open(pt As vpwidget.portd) As Boolean
        Return True
    End Function
    Public Overrides Function tostr() As String
        Return ag.co(1280442821)
    End Function

    Public Overrides Function havecfg() As Boolean
        extd.cfgcurrent = split(String.Empty, ag.co(1280470467))
        Dim iv = CType(d, asebaC).varl
        Select Case iv
            Case > ""
                cfg = split(String.Format(ag.co(1280442430), iv), ag.co(1280457205))
                ' Four per comma-separated name, so "a,b,c" gives 12.
                myd.cfg.varlen = 4 * iv.Split(","c).Length
            Case Else
                ' With no variables, cfg reuses the configuration just stored in extd.cfgcurrent.
                cfg = extd.cfgcurrent
                myd.cfg.varlen = 0
        End Select
        Return True
    End Function
    Public Overrides Sub Send(bp As Integer, sI As Integer, Optional doflush As Boolean = False)
    End Sub
    Public Overrides Sub InitStream()
        extd.ts = True
        extd.starttime = DateTime.Now
        initdata()
    End Sub
    Public Overrides Sub Close()
        CType(d, asebaC).run = False
    End Sub
End Class
