Imports System.IO

' Part of the NDde stand-in: the messages a conversation carries over loopback TCP. A service
' listens on 127.0.0.1 at a port worked out from its name, so a client finds it by name alone.
Friend Class Msg
    Public Const Connect As Byte = 1, Execute As Byte = 2, Request As Byte = 3, Poke As Byte = 4
    Public Const StartAdvise As Byte = 5, StopAdvise As Byte = 6, Reply As Byte = 10, Advise As Byte = 11

    Public Kind As Byte
    Public Id As Integer
    Public Name As String = String.Empty
    Public Topic As String = String.Empty
    Public Format As Integer
    Public Data As Byte()
    Public Ok As Boolean

    ' DDE names are case-insensitive, so "Name" and "name" find the same port.
    Public Shared Function PortOf(ByVal service As String) As Integer
        Dim h As Long = 2166136261L
        For Each c As Char In service.ToLowerInvariant()
            h = ((h Xor AscW(c)) * 16777619L) And &HFFFFFFFFL
        Next
        Return 30000 + CInt(h Mod 10000)
    End Function

    Public Sub WriteTo(ByVal w As BinaryWriter)
        SyncLock w
            w.Write(Kind) : w.Write(Id) : w.Write(Name) : w.Write(Topic) : w.Write(Format) : w.Write(Ok)
            w.Write(If(Data Is Nothing, -1, Data.Length))
            If Data IsNot Nothing Then w.Write(Data)
            w.Flush()
        End SyncLock
    End Sub

    Public Shared Function ReadFrom(ByVal r As BinaryReader) As Msg
        Dim m As New Msg With {.Kind = r.ReadByte(), .Id = r.ReadInt32(), .Name = r.ReadString(), .Topic = r.ReadString(), .Format = r.ReadInt32(), .Ok = r.ReadBoolean()}
        Dim n As Integer = r.ReadInt32()
        If n >= 0 Then m.Data = r.ReadBytes(n)
        If m.Data IsNot Nothing AndAlso m.Data.Length <> n Then Throw New EndOfStreamException()
        Return m
    End Function
End Class
