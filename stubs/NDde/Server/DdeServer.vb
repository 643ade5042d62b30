Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Server

    ' Stands in for NDde's DdeConversation: one client's conversation with a server.
    Public NotInheritable Class DdeConversation
        Private Shared lastHandle As Integer
        Private ReadOnly _service, _topic As String
        Private ReadOnly _handle As IntPtr
        Friend ReadOnly sock As TcpClient
        Friend ReadOnly writer As BinaryWriter
        ' item -> (format, hot) of each advise loop
        Friend ReadOnly advises As New Dictionary(Of String, KeyValuePair(Of Integer, Boolean))(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal service As String, ByVal topic As String, ByVal sock As TcpClient)
            _service = service
            _topic = topic
            _handle = New IntPtr(Interlocked.Increment(lastHandle))
            Me.sock = sock
            writer = New BinaryWriter(sock.GetStream())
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

        Public ReadOnly Property Handle As IntPtr
            Get
                Return _handle
            End Get
        End Property
    End Class

    ' Stands in for NDde's DdeServer: registers a service name on this machine and hands each
    ' client's execute, request, poke and advise to the On... overridables, all on its Context thread.
    Public MustInherit Class DdeServer
        Private ReadOnly _service As String
        Private ReadOnly _context As New DdeContext()
        Private listener As TcpListener
        Private ReadOnly conversations As New List(Of DdeConversation)

        Public Structure ExecuteResult
            Private done As Boolean
            Public Shared ReadOnly Processed As New ExecuteResult With {.done = True}
            Public Shared ReadOnly NotProcessed As New ExecuteResult
            Friend ReadOnly Property IsProcessed As Boolean
                Get
                    Return done
                End Get
            End Property
        End Structure

        Public Structure PokeResult
            Private done As Boolean
            Public Shared ReadOnly Processed As New PokeResult With {.done = True}
            Public Shared ReadOnly NotProcessed As New PokeResult
            Friend ReadOnly Property IsProcessed As Boolean
                Get
                    Return done
                End Get
            End Property
        End Structure

        Public Structure RequestResult
            Private _data As Byte()
            Public Shared ReadOnly NotProcessed As New RequestResult
            Public Sub New(ByVal data As Byte())
                _data = data
            End Sub
            Friend ReadOnly Property Data As Byte()
                Get
                    Return _data
                End Get
            End Property
        End Structure

        Public Sub New(ByVal service As String)
            _service = service
        End Sub

        Public ReadOnly Property Context As DdeContext
            Get
                Return _context
            End Get
        End Property

        Public Overridable Sub Register()
            If listener IsNot Nothing Then Throw New DdeException("The server is already registered.")
            Dim l As New TcpListener(IPAddress.Loopback, Msg.PortOf(_service))
            Try
                l.Start()
            Catch ex As SocketException
                Throw New DdeException("The service " & _service & " could not be registered: " & ex.Message)
            End Try
            listener = l
            Dim t As New Thread(AddressOf acceptLoop)
            t.IsBackground = True
            t.Start(l)
        End Sub

        Public Overridable Sub Unregister()
            If listener Is Nothing Then Throw New DdeException("The server is not registered.")
            listener.Stop()
            listener = Nothing
            For Each c As DdeConversation In snapshot()
                c.sock.Close()
            Next
        End Sub

        ' Sends the item's current data (from OnAdvise) to every conversation advising it on that topic.
        Public Sub Advise(ByVal topic As String, ByVal item As String)
            onContext(Function()
                          For Each c As DdeConversation In snapshot()
                              Dim loopOf As KeyValuePair(Of Integer, Boolean)
                              If Not String.Equals(c.Topic, topic, StringComparison.OrdinalIgnoreCase) OrElse Not c.advises.TryGetValue(item, loopOf) Then Continue For
                              Dim data As Byte() = OnAdvise(topic, item, loopOf.Key)
                              If data Is Nothing Then Continue For
                              Try
                                  Call New Msg With {.Kind = Msg.Advise, .Name = item, .Topic = topic, .Format = loopOf.Key, .Data = If(loopOf.Value, data, Nothing)}.WriteTo(c.writer)
                              Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                              End Try
                          Next
                          Return Nothing
                      End Function)
        End Sub

        Protected Overridable Function OnBeforeConnect(ByVal topic As String) As Boolean
            Return True
        End Function

        Protected Overridable Sub OnAfterConnect(ByVal conversation As DdeConversation)
        End Sub

        Protected Overridable Sub OnDisconnect(ByVal conversation As DdeConversation)
        End Sub

        Protected Overridable Function OnStartAdvise(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As Boolean
            Return True
        End Function

        Protected Overridable Sub OnStopAdvise(ByVal conversation As DdeConversation, ByVal item As String)
        End Sub

        Protected Overridable Function OnExecute(ByVal conversation As DdeConversation, ByVal command As String) As ExecuteResult
            Return ExecuteResult.NotProcessed
        End Function

        Protected Overridable Function OnPoke(ByVal conversation As DdeConversation, ByVal item As String, ByVal data() As Byte, ByVal format As Integer) As PokeResult
            Return PokeResult.NotProcessed
        End Function

        Protected Overridable Function OnRequest(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As RequestResult
            Return RequestResult.NotProcessed
        End Function

        Protected Overridable Function OnAdvise(ByVal topic As String, ByVal item As String, ByVal format As Integer) As Byte()
            Return Nothing
        End Function

        Private Function snapshot() As DdeConversation()
            SyncLock conversations
                Return conversations.ToArray()
            End SyncLock
        End Function

        Private Function onContext(ByVal f As Func(Of Object)) As Object
            Return _context.Invoke(f, Nothing)
        End Function

        Private Sub acceptLoop(ByVal l As Object)
            Try
                Do
                    Dim t As New Thread(AddressOf serve)
                    t.IsBackground = True
                    t.Start(DirectCast(l, TcpListener).AcceptTcpClient())
                Loop
            Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
            End Try
        End Sub

        ' One client: the connect handshake, then each request answered in turn until it leaves.
        Private Sub serve(ByVal o As Object)
            Dim sock As TcpClient = DirectCast(o, TcpClient)
            Dim conv As DdeConversation = Nothing
            Try
                Dim r As New BinaryReader(sock.GetStream())
                Dim hello As Msg = Msg.ReadFrom(r)
                Dim c As New DdeConversation(_service, hello.Topic, sock)
                Dim ok As Boolean = hello.Kind = Msg.Connect AndAlso String.Equals(hello.Name, _service, StringComparison.OrdinalIgnoreCase) AndAlso CBool(onContext(Function() OnBeforeConnect(hello.Topic)))
                Call New Msg With {.Kind = Msg.Reply, .Ok = ok}.WriteTo(c.writer)
                If Not ok Then Return
                conv = c
                SyncLock conversations
                    conversations.Add(conv)
                End SyncLock
                onContext(Function()
                              OnAfterConnect(conv)
                              Return Nothing
                          End Function)
                Do
                    Dim m As Msg = Msg.ReadFrom(r)
                    Dim answer As Msg
                    Try
                        answer = onContext(Function() handle(conv, m))
                    Catch ex As Exception
                        answer = New Msg With {.Ok = False}
                    End Try
                    answer.Kind = Msg.Reply
                    answer.Id = m.Id
                    answer.WriteTo(conv.writer)
                Loop
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is SocketException
            Finally
                sock.Close()
                If conv IsNot Nothing Then
                    SyncLock conversations
                        conversations.Remove(conv)
                    End SyncLock
                    onContext(Function()
                                  OnDisconnect(conv)
                                  Return Nothing
                              End Function)
                End If
            End Try
        End Sub

        Private Function handle(ByVal conv As DdeConversation, ByVal m As Msg) As Msg
            Select Case m.Kind
                Case Msg.Execute
                    Return New Msg With {.Ok = OnExecute(conv, m.Name).IsProcessed}
                Case Msg.Request
                    Dim data As Byte() = OnRequest(conv, m.Name, m.Format).Data
                    Return New Msg With {.Ok = data IsNot Nothing, .Data = data, .Format = m.Format}
                Case Msg.Poke
                    Return New Msg With {.Ok = OnPoke(conv, m.Name, m.Data, m.Format).IsProcessed}
                Case Msg.StartAdvise
                    Dim ok As Boolean = OnStartAdvise(conv, m.Name, m.Format)
                    If ok Then conv.advises(m.Name) = New KeyValuePair(Of Integer, Boolean)(m.Format, m.Ok)
                    Return New Msg With {.Ok = ok}
                Case Msg.StopAdvise
                    If Not conv.advises.Remove(m.Name) Then Return New Msg With {.Ok = False}
                    OnStopAdvise(conv, m.Name)
                    Return New Msg With {.Ok = True}
            End Select
            Return New Msg With {.Ok = False}
        End Function
    End Class

End Namespace
