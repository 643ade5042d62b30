Imports System.Text
Imports System.Threading
Imports NDde.Server
Imports vpClient
Imports Xunit

' A minimal server in the way of 005's ddeServerC (which does not build yet): it answers
' execute, poke, request and advise for item "n" in formats 1 and 12.
Public Class TestServer
    Inherits DdeServer
    Public executed As New List(Of String)
    Public poked As New Dictionary(Of String, String)
    Public stopped As New List(Of String)
    Public value As Integer = 7
    Public ReadOnly name As String

    Public Sub New(ByVal service As String)
        MyBase.New(service)
        name = service
    End Sub

    Protected Overrides Function OnExecute(ByVal conversation As DdeConversation, ByVal command As String) As ExecuteResult
        executed.Add(conversation.Topic & ":" & command)
        Return If(command = "bad", ExecuteResult.NotProcessed, ExecuteResult.Processed)
    End Function

    Protected Overrides Function OnPoke(ByVal conversation As DdeConversation, ByVal item As String, ByVal data() As Byte, ByVal format As Integer) As PokeResult
        poked(item) = Encoding.ASCII.GetString(data).TrimEnd(ChrW(0))
        Return PokeResult.Processed
    End Function

    Protected Overrides Function OnRequest(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As RequestResult
        If item <> "n" Then Return RequestResult.NotProcessed
        Return New RequestResult(bytes(format))
    End Function

    Protected Overrides Function OnStartAdvise(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As Boolean
        Return item = "n"
    End Function

    Protected Overrides Sub OnStopAdvise(ByVal conversation As DdeConversation, ByVal item As String)
        stopped.Add(item)
    End Sub

    Protected Overrides Function OnAdvise(ByVal topic As String, ByVal item As String, ByVal format As Integer) As Byte()
        Return bytes(format)
    End Function

    Private Function bytes(ByVal format As Integer) As Byte()
        If format = 12 Then Return BitConverter.GetBytes(value)
        Return Encoding.ASCII.GetBytes(value & vbNullChar)
    End Function
End Class

Public Class ClientTests
    Private Shared Function serve() As TestServer
        Dim s As New TestServer("test" & Guid.NewGuid().ToString("N"))
        s.Register()
        Return s
    End Function

    Private Shared Function connected(ByVal s As TestServer) As Main
        Dim m As New Main(s.name, "get")
        Assert.StartsWith("connected", m.connect())
        Return m
    End Function

    <Fact>
    Public Sub ExecuteReachesServerUntilDisconnected()
        Dim s As TestServer = serve()
        Try
            Dim m As Main = connected(s)
            Assert.Equal("executed connect", m.execute("connect"))
            Assert.Equal({"get:connect"}, s.executed)
            Assert.NotEqual("executed bad", m.execute("bad"))
            Assert.Equal("disconnected", m.disconnect())
            Assert.Equal("not connected", m.execute("connect"))
        Finally
            s.Unregister()
        End Try
    End Sub

    <Fact>
    Public Sub RequestReturnsReplyOrNothingWithStatus()
        Dim s As TestServer = serve()
        Try
            Dim m As Main = connected(s)
            Assert.Equal("7", m.decode(m.request("n", 12), 12))
            Assert.Equal("requested n", m.getlastStatus())
            Assert.Null(m.request("unknown", 1))
            Assert.NotEqual("requested unknown", m.getlastStatus())
        Finally
            s.Unregister()
        End Try
    End Sub

    <Fact>
    Public Sub PokeSendsText()
        Dim s As TestServer = serve()
        Try
            Assert.Equal("poked m", connected(s).poke("m", "10000"))
            Assert.Equal("10000", s.poked("m"))
        Finally
            s.Unregister()
        End Try
    End Sub

    <Fact>
    Public Sub AdviseRaisesUpdatesUntilStopped()
        Dim s As TestServer = serve()
        Try
            Dim m As Main = connected(s)
            Dim got As New List(Of String)
            AddHandler m.advise, Sub(b, f)
                                     SyncLock got
                                         got.Add(m.decode(b, f))
                                     End SyncLock
                                 End Sub
            Assert.NotEqual("advising other", m.startAdvise("other", 1))
            Assert.Equal("advising n", m.startAdvise("n", 1))
            s.value = 9
            s.Advise("get", "n")
            For i As Integer = 1 To 100
                If got.Count > 0 Then Exit For
                Thread.Sleep(50)
            Next
            Assert.Equal("stopped advising n", m.stopAdvise("n", 1))
            Assert.Equal({"n"}, s.stopped)
            s.Advise("get", "n")
            Thread.Sleep(300)
            Assert.Equal({"9"}, got)
        Finally
            s.Unregister()
        End Try
    End Sub

    <Fact>
    Public Sub DecodeReadsTextFormatsUpToNulAndFormat12AsIntegers()
        Dim m As New Main()
        Dim text() As Byte = Encoding.ASCII.GetBytes("1.5 2" & vbNullChar & "x")
        Assert.Equal("1.5 2", m.decode(text, 1))
        Assert.Equal("1.5 2", m.decode(text, 11))
        Assert.Equal("5,-1", m.decode({5, 0, 0, 0, 255, 255, 255, 255}, 12))
        Assert.Equal(String.Empty, m.decode(Nothing, 1))
    End Sub

    <Fact>
    Public Sub ConnectToUnknownServiceFails()
        Dim m As New Main("nobody" & Guid.NewGuid().ToString("N"), "get")
        Assert.Contains("failed", m.connect())
        Assert.Null(m.request("n", 1))
        Assert.Equal("not connected", m.getlastStatus())
    End Sub
End Class
