' Acts as a serial-style link that reads from the port and never writes to it. InitStream opens
' the port at the lower of the device's maximum baud and the port's baud, passing the shared
' buffer b. The port then calls _openvalue with a byte count, and _openvalue copies that many
' bytes from b into the terminal ring before zeroing the count. Send only stages two bytes in bout
' and raises baudclick.
Imports vpwidget
Public Class PicC : Inherits ComlinkC
    Dim brstuff As Integer 'config compatble with serial
    Dim baudclick As Boolean 'baud slick pending 
    Overrides Function tostr() As String
        Return "pic"
    End Function

    'exec
    Overrides Function havecfg() As Boolean
        extd.cfgcurrent = Nothing
        Return True
    End Function

    Overloads Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
        bout(0) = 97 + bp
        bout(1) = sI
        baudclick = True
    End Sub

    Overrides Sub InitStream()
        extd.ts = True
        _port.OpenStream(AddressOf _openvalue, AddressOf doerr, _
           Math.Min(myd.custom.maxbaud, myd.portd.portbaud), b)

        conduitstate = 7
        cfg = vpwidget.globals.split("", ",")
    End Sub

    Overrides Sub Close()
        If Not _port Is Nothing AndAlso _port.isopen Then
            _port.close()
        End If
    End Sub


    Private Sub _openvalue(ByRef c As Integer)
        Dim i As Integer
        Try
            For i = 0 To c - 1
                extd.terminalIn(extd.termIdx) = b(i)
                ' The ring index wraps at 5000, so 4999 is followed by 0; an exception inside the
                ' loop is swallowed and c is still reset.
                extd.termIdx = (extd.termIdx + 1) Mod 5000
            Next
        Catch ex As Exception

        End Try
        c = 0
    End Sub
End Class
