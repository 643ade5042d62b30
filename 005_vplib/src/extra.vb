' Keeps a list of data channel indices for an overview, rebuilt when dothis gets code 3. Other
' codes do nothing, and the function returns Nothing, which is 0 as an Integer.
Imports vpwidget.globals
Imports vpwidget
Imports System.Drawing.Drawing2D

Public Class extra : Implements ExtData.doer
    ''' <summary>Key of the running extra in extd.obj.</summary>
    Public Const typeObj As String = "extra"
    Public overview As New List(Of Integer)
    Public Function dothis(ByVal x As Integer, Optional ByVal y As Object = Nothing) As Integer Implements ExtData.doer.dothis
        Select Case x
            Case 0
            Case 1
            Case 2
            Case 3 ' update overviewList
                overview.Clear()
                ' The channels entry is used only when extd.mode > 0 or mode2 = 1. Names that
                ' lookupInt cannot find (-1) are skipped.
                If d.cfg.hasEntry("channels") And (extd.mode > 0 Or (extd.mode2 = 1)) Then
                    Dim s As String = d.cfg.get_cfgstring("channels")
                    Dim e As String = String.Empty
                    Dim c As Dictionary(Of String, String) = d.cfg.parsenamedetail(s, e)
                    For Each ss As String In d.cfg.splitparens(c(""))
                        Dim n As Integer = d.dat.lookupInt(ss)
                        If n > -1 Then
                            overview.Add(n)
                        End If
                    Next
                Else
                    ' global overview
                    For i = 0 To d.dat.numCh - 1
                        overview.Add(i)
                    Next
                End If
        End Select
        Return Nothing
    End Function

End Class
