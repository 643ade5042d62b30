Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace Client

    ' Stands in for NDde's DdeAdviseEventArgs: one hot-link update.
    Public Class DdeAdviseEventArgs
        Inherits EventArgs
        Private ReadOnly _item As String
        Private ReadOnly _format As Integer
        Private ReadOnly _data As Byte()

        Friend Sub New(ByVal item As String, ByVal format As Integer, ByVal data As Byte())
            _item = item
            _format = format
            _data = data
        End Sub

        Public ReadOnly Property Item As String
            Get
                Return _item
            End Get
        End Property

        Public ReadOnly Property Format As Integer
            Get
                Return _format
            End Get
        End Property

        Public ReadOnly Property Data As Byte()
            Get
                Return _data
            End Get
        End Property

        ' The data as ASCII text up to its terminating NUL.
        Public ReadOnly Property Text As String
            Get
                If _data Is Nothing Then Return Nothing
                Dim n As Integer = Array.IndexOf(_data, CByte(0))
                Return Encoding.ASCII.GetString(_data, 0, If(n < 0, _data.Length, n))
            End Get
        End Property
    End Class

    ' Stands in for NDde's DdeDisconnectedEventArgs.
    Public Class DdeDisconnectedEventArgs
        Inherits EventArgs
        Private ReadOnly _server As Boolean

        Friend Sub New(ByVal serverInitiated As Boolean)
            _server = serverInitiated
        End Sub

        Public ReadOnly Property IsServerInitiated As Boolean
            Get
                Return _server
            End Get
        End Property
    End Class

    ' Stands in for NDde's DdeClient: a conversation with a service and topic registered on this
    ' machine (see DdeServer), carried over loopback TCP.
    Public Class DdeClient
        Private Class Link
            Public sock As TcpClient
            Public writer As BinaryWriter
            Public replies As New BlockingCollection(Of Msg)
            Public closedByClient As Boolean
        End Class

        Private ReadOnly _service, _topic As String
        Private current As Link
        Private lastId As Integer
        Private ReadOnly callLock As New Object

        Public Event Advise As EventHandler(Of DdeAdviseEventArgs)
        Public Event Disconnected As EventHandler(Of DdeDisconnectedEventArgs)

        Public Sub New(ByVal service As String, ByVal topic As String)
            _service = service
            _topic = topic
        End Sub

        Public ReadOnly Property Service As String
            Get
                Return _service
            End Get
        End Property

        Public ReadOnly Property Topic As String
            Get
                Return _topic
            End Get
        End Property

        Public Sub Connect()
            If current IsNot Nothing Then Throw New DdeException("The client is already connected.")
            Dim l As New Link With {.sock = New TcpClient()}
            Dim r As BinaryReader
            Try
                l.sock.Connect(IPAddress.Loopback, Msg.PortOf(_service))
                l.writer = New BinaryWriter(l.sock.GetStream())
                Call New Msg With {.Kind = Msg.Connect, .Name = _service, .Topic = _topic}.WriteTo(l.writer)
                l.sock.ReceiveTimeout = 10000
                r = New BinaryReader(l.sock.GetStream())
                If Not Msg.ReadFrom(r).Ok Then Throw New IOException()
                l.sock.ReceiveTimeout = 0
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
                l.sock.Close()
                Throw New DdeException("The client failed to connect to " & _service & "|" & _topic & ".")
            End Try
            current = l
            Dim t As New Thread(Sub() readLoop(l, r))
            t.IsBackground = True
            t.Start()
        End Sub

        Public Sub Disconnect()
            Dim l As Link = current
            If l Is Nothing Then Throw New DdeException("The client is not connected.")
            current = Nothing
            l.closedByClient = True
            l.sock.Close()
        End Sub

        Public Sub Execute(ByVal command As String, ByVal timeout As Integer)
            transact(New Msg With {.Kind = Msg.Execute, .Name = command}, timeout, "execute " & command)
        End Sub

        Public Function Request(ByVal item As String, ByVal format As Integer, ByVal timeout As Integer) As Byte()
            Return transact(New Msg With {.Kind = Msg.Request, .Name = item, .Format = format}, timeout, "request " & item).Data
        End Function

        Public Sub Poke(ByVal item As String, ByVal data() As Byte, ByVal format As Integer, ByVal timeout As Integer)
            transact(New Msg With {.Kind = Msg.Poke, .Name = item, .Data = data, .Format = format}, timeout, "poke " & item)
        End Sub

        Public Sub StartAdvise(ByVal item As String, ByVal format As Integer, ByVal hot As Boolean, ByVal timeout As Integer)
            transact(New Msg With {.Kind = Msg.StartAdvise, .Name = item, .Format = format, .Ok = hot}, timeout, "start advising " & item)
        End Sub

        Public Sub StopAdvise(ByVal item As String, ByVal timeout As Integer)
            transact(New Msg With {.Kind = Msg.StopAdvise, .Name = item}, timeout, "stop advising " & item)
        End Sub

        ' Sends one request and waits for its answer; a refusal, a timeout or a lost link is a DdeException.
        Private Function transact(ByVal m As Msg, ByVal timeout As Integer, ByVal what As String) As Msg
            Dim l As Link = current
            If l Is Nothing Then Throw New DdeException("The client is not connected.")
            SyncLock callLock
                lastId += 1
                m.Id = lastId
                Try
                    m.WriteTo(l.writer)
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                    Throw New DdeException("The client failed to " & what & ": the conversation has ended.")
                End Try
                Dim answer As Msg = Nothing
                Do
                    If Not l.replies.TryTake(answer, timeout) Then
                        Throw New DdeException("The client failed to " & what & ": " & If(l.replies.IsAddingCompleted, "the conversation has ended.", "no answer in time."))
                    End If
                Loop Until answer.Id = m.Id
                If Not answer.Ok Then Throw New DdeException("The server refused to " & what & ".")
                Return answer
            End SyncLock
        End Function

        Private Sub readLoop(ByVal l As Link, ByVal r As BinaryReader)
            Try
                Do
                    Dim m As Msg = Msg.ReadFrom(r)
                    If m.Kind = Msg.Advise Then
                        RaiseEvent Advise(Me, New DdeAdviseEventArgs(m.Name, m.Format, m.Data))
                    Else
                        l.replies.Add(m)
                    End If
                Loop
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is SocketException
            End Try
            l.replies.CompleteAdding()
            l.sock.Close()
            Interlocked.CompareExchange(current, Nothing, l)
            RaiseEvent Disconnected(Me, New DdeDisconnectedEventArgs(Not l.closedByClient))
        End Sub
    End Class

End Namespace
