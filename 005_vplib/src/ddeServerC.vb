Imports System
Imports System.ComponentModel
Imports NDde
Imports NDde.Client
Imports NDde.Server
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Collections.Generic
Imports System.Timers
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Threading
Imports vpwidget
Imports System.Drawing.Drawing2D

''' <summary>
''' Wraps one outgoing DDE conversation per server and topic. varl maps each remote item to the
''' local names that receive its advised values.
''' </summary>
Public Class ddeClientC
    Public varl As New Dictionary(Of String, List(Of String))

    Public c As DdeClient

    ''' <summary>
    ''' Connects at once, and routes disconnect and advise events to the owning server's handlers so
    ''' incoming data reaches that server instance.
    ''' </summary>
    Public Sub New(ByVal server As String, ByVal topic As String, ByVal m As ddeServerC)
        c = New DdeClient(server, topic)
        AddHandler c.Disconnected, AddressOf m.OnDisconnected
        AddHandler c.Advise, AddressOf m.OnAdviseClient
        c.Connect()
    End Sub

    ''' <summary>
    ''' An advise loop is started only the first time an item appears; later calls just append
    ''' another local name to that item's list.
    ''' </summary>
    Public Function start(ByVal item As String, ByVal v As String) As Boolean
        If Not varl.ContainsKey(item) Then
            varl(item) = New List(Of String)
            c.StartAdvise(item, 1, True, 60000)
        End If
        varl(item).Add(v)
    End Function

    ''' <summary>
    ''' Removes one local name and drops the item once its list is empty. The handlers are detached
    ''' and the conversation is disconnected only when no items remain, and the True result then
    ''' tells the caller to drop this client from clientl.
    ''' </summary>
    Public Function unlink(ByVal item As String, ByVal v As String, ByVal m As ddeServerC) As Boolean
        If varl.ContainsKey(item) Then
            If varl(item).Contains(v) Then varl(item).Remove(v)
        End If
        If varl.ContainsKey(item) AndAlso varl(item).Count = 0 Then varl.Remove(item)
        If varl.Count > 0 Then Return False

        RemoveHandler c.Disconnected, AddressOf m.OnDisconnected
        RemoveHandler c.Advise, AddressOf m.OnAdviseClient
        c.Disconnect()
        Return True
    End Function

End Class

Public Class ddeServerC
    Inherits DdeServer
    Private WithEvents theTimer As New System.Timers.Timer()
    Public Sub New(ByVal service As String)
        MyBase.New(service)
        ' The thread runs doadvise, which only sleeps in 500 ms steps while extd.running is true.
        Dim aThread As New Threading.Thread(AddressOf doadvise)
        aThread.Start()

    End Sub
    Public Sub doadvise()
        Try
            While extd.running
                Thread.Sleep(500)
            End While
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Newtim(ByVal service As String)
        theTimer.Interval = 100
        ' Raising Elapsed through the conversation context's ISynchronizeInvoke runs the handler
        ' on that object's thread.
        theTimer.SynchronizingObject = CType(Me.Context, System.ComponentModel.ISynchronizeInvoke)
    End Sub
    ''' <summary>
    ''' On each tick every avisel entry is visited. Modes 0 and 1 advise unconditionally. Mode 2
    ''' advises only on a rising crossing (oldv &lt;= trigV and the new value &gt; trigV), and mode
    ''' 3 only on a falling crossing. For example, with trigV 5, oldv 4 and a new reading of 6, mode
    ''' 2 advises. An error in one entry is traced and the loop continues.
    ''' </summary>
    Private Sub OnElapsed(ByVal obj As Object, ByVal args As ElapsedEventArgs) Handles theTimer.Elapsed
        ' Disabling the timer for the whole pass keeps a slow pass from overlapping the next tick;
        ' it is re-enabled only at the end.
        theTimer.Enabled = False 'prevent multithreads
        Try
            For Each v As aviseC In avisel.Values
                Try
                    If v.mode > 1 Then
                        Dim dat As Double = v.trigCh.getdbl
                        If v.mode = 2 AndAlso v.oldv <= v.trigV AndAlso dat > v.trigV Then
                        ElseIf v.mode = 3 AndAlso v.oldv >= v.trigV AndAlso dat < v.trigV Then
                        Else
                            ' Skipping the Advise still stores the reading in oldv, so the next
                            ' crossing test compares against the latest value.
                            GoTo sk
                        End If
                        Advise(v.topic, v.item)
sk:
                        v.oldv = dat
                    Else
                        Advise(v.topic, v.item)
                    End If
                Catch ex As Exception
                    Tracer("error advise " & v.topic & v.item & " " & ex.Message, 0)
                End Try
            Next
        Catch ex As Exception
            Tracer("error advise loop " & ex.Message, 0)
        End Try
        ' The next interval comes from the bt(1) setting with a 10 ms floor. For example, "3"
        ' gives 10 and "250" gives 250.
        theTimer.Interval = Math.Max(10, vali(bt(1)))
        theTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' A subscription is accepted only for formats listed in bu, and only when aviseC.init returns
    ''' Nothing. The key is topic and item joined. A repeated request keeps the first registered
    ''' object yet still returns True.
    ''' </summary>
    Protected Overrides Function OnStartAdvise(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As Boolean
        If Array.IndexOf(bu, format) > -1 Then
            Dim av As New aviseC
            If av.init(conversation.Topic, item) Is Nothing Then
                If Not avisel.ContainsKey(conversation.Topic & item) Then avisel.Add(conversation.Topic & item, av)
                Return True
            End If
        End If
        Return False
    End Function
    Protected Overrides Sub OnStopAdvise(ByVal conversation As DdeConversation, ByVal item As String)
        Console.WriteLine("onstopadv...".PadRight(16) & "service: " & _
        conversation.Service & vbTab & "topic: " & conversation.Topic & vbTab & "handle: " & _
        conversation.Handle.ToString & vbTab & "item: " & item & "...completed")
        Try
            ' Removing the entry here is what stops OnElapsed from advising this topic and item
            ' again.
            avisel.Remove(conversation.Topic & item)
        Catch ex As Exception
            Tracer("error onstopadvise " & item, 0)
        End Try
    End Sub

    Private Sub clientgen(ByVal v As String, ByVal s As String, ByVal remove As Boolean)
        Dim r As String
        ' The string must end with "@dde=server|topic!item". For example, "@dde=srv|tp!it" yields
        ' server srv, topic tp and remote item it. A string that does not match is traced and
        ' ignored.
        Dim match As Match = Regex.Match(s, "@dde=(.+?)\|([^!]+)!(.+)$")
        If Not match.Success Then
            Tracer("@dde= defines the connection " & s, 0) : Exit Sub
        End If
        Dim server As String = match.Groups(1).Value
        Dim topic As String = match.Groups(2).Value
        r = match.Groups(3).Value
        Try
            Dim d As ddeClientC = Nothing
            ' Clients are shared per server and topic joined together, so several local names can
            ' ride one conversation.
            If clientl.ContainsKey(server & topic) Then
                d = clientl(server & topic)
            End If
            If remove Then
                If d IsNot Nothing AndAlso d.unlink(r, v, Me) Then
                    clientl.Remove(server & topic)
                End If
            Else
                If d Is Nothing Then
                    d = New ddeClientC(server, topic, Me)
                    clientl(server & topic) = d
                End If
                d.start(r, v)
            End If
        Catch ex As Exception
            Tracer(ex.Message, 0)
        End Try
    End Sub


    ''' <summary>
    ''' The DdeClient's service and topic find the wrapper. Each local name linked to the advised
    ''' item is resolved in d.dat, and the text value is sent to d.cfg.varptr plus boffset shifted
    ''' left 2. For example, varptr 1000 with boffset 3 gives 1012. A failure for one name is traced
    ''' without stopping the others.
    ''' </summary>
    Public Sub OnAdviseClient(ByVal sender As Object, ByVal args As DdeAdviseEventArgs)
        Console.WriteLine("advise from client adv: " & args.Text)
        Dim dc As ddeClientC
        Dim client As DdeClient = CType(sender, DdeClient)
        dc = clientl(client.Service & client.Topic)
        For Each s As String In dc.varl(args.Item)
            Try
                extd.send(d.cfg.varptr + (d.dat.lookup(s, True).boffset << 2), vpwidget.globals.val(args.Text), True)
            Catch
                Tracer("read advise from client " & args.Text, 0)
            End Try
        Next
    End Sub

    Public Sub OnDisconnected(ByVal sender As Object, ByVal args As DdeDisconnectedEventArgs)
    End Sub
    Public Function connectprop(ByVal i As Object) As Boolean 'connect after start prog
        ' The argument is converted with CBool before being handed to extd.connectProp; OnExecute
        ' calls this through mf.Invoke so it runs on the UI thread.
        Return extd.connectProp(CBool(i))
    End Function
    ''' <summary>
    ''' The "load(file)" command: compiles the file, loads it into the device and connects.
    ''' </summary>
    Private Sub loadprop(ByVal x)
        ' The file name is not among the arguments passed to ProgressD.run, so it has to be stored
        ' in d.fn before the load starts.
        d.fn = CStr(x)
        ProgressD.run(md, "Loading ...", 30000, AddressOf linkG.loadprop, String.Empty, Nothing)
    End Sub

    Protected Overrides Function OnExecute(ByVal conversation As DdeConversation, ByVal command As String) As ExecuteResult

        Console.WriteLine("receiveexec...".PadRight(16) & "service: " & _
        conversation.Service & vbTab & "topic: " & conversation.Topic & vbTab & "handle: " & _
        conversation.Handle.ToString & vbTab & "cmd: " & command & "...completed")
        ' Exact commands are matched against ac.bt entries first. Any other command goes through
        ' the prefix tests and regexes, and every path returns Processed, even for unknown
        ' commands.
        Select Case command
            Case ac.bt(3)
                mf.Invoke(New doUIThread(AddressOf connectprop), True)
                command = String.Empty
            Case ac.bt(5) 'disconnect from prop
                extd.disconnectProp()
            Case ac.bt(14)
                Dim d As ddeClientC

                ' Every outgoing conversation is closed and all links are forgotten at once,
                ' without going through unlink.
                For Each d In clientl.Values
                    d.c.Disconnect()
                Next
                clientl.Clear()
            Case ac.bt(54)
                ' Clearing avisel stops all timer-driven advising, because OnElapsed only walks
                ' this collection.
                avisel.Clear()
            Case ac.bt(13), ac.bt(2), ac.bt(45)
                extd.mainform.poke(command, String.Empty)
            Case Else
                ' The three prefix tests are independent, so one command can trigger several
                ' pokes. Each passes on the text after a fixed count of characters (8, 6 or 7),
                ' and the regex tests still run afterwards.
                If command.StartsWith(ac.bt(46), StringComparison.Ordinal) Then extd.mainform.poke(ac.bt(47), command.Substring(8))
                If command.StartsWith(ac.bt(39), StringComparison.Ordinal) Then extd.mainform.poke(ac.bt(16), command.Substring(6))
                If command.StartsWith(ac.bt(53), StringComparison.Ordinal) Then extd.mainform.poke(ac.bt(51), command.Substring(7))
                ' The regexes are tried in order: load, link, then unlink, and the first match
                ' ends the Select. The unknown-command trace fires only when none of them match,
                ' even if a prefix poke already ran.
                Dim match As Match = Regex.Match(command, ac.bt(52))
                If match.Success Then
                    mf.Invoke(New doUIThread(AddressOf loadprop), match.Groups(1).Value)
                    Exit Select
                End If
                match = Regex.Match(command, ac.bt(50))
                If match.Success Then
                    clientgen(match.Groups(1).Value, match.Groups(2).Value, False)
                    Exit Select
                End If
                match = Regex.Match(command, ac.bt(55))
                If match.Success Then
                    clientgen(match.Groups(1).Value, match.Groups(2).Value, True)
                    Exit Select
                End If
                Tracer("dde execute unknown: " & command, 0)
        End Select
        Return ExecuteResult.Processed
    End Function

    Protected Overrides Function OnPoke(ByVal conversation As DdeConversation, ByVal item As String, ByVal data() As Byte, ByVal format As Integer) As PokeResult
        Dim result As PokeResult
        Dim i As Integer
        Dim s As String, b As Byte
        ' Only format 1 is handled, and any other format returns the default result.
        Select Case format
            Case 1
                Try
                    ' A trailing zero byte is dropped from the text. For example, "ab" plus NUL (3
                    ' bytes) gives i = 2 and "ab", and "ab" without a terminator also gives "ab".
                    i = CInt(data.Length - 1)
                    If data(i) > 0 Then
                        i += 1
                    End If
                    s = System.Text.Encoding.ASCII.GetString(data, 0, i)
                    Select Case item
                        Case ac.bt(48)
                            ' Every poked byte, including a trailing zero, goes into a 5000-slot
                            ' ring buffer whose index wraps from 4999 back to 0.
                            For Each b In data
                                extd.terminalIn(extd.termIdx) = b
                                extd.termIdx = (extd.termIdx + 1) Mod 5000
                            Next
                        Case Else
                            ' An item named in bs updates the matching bt setting and restarts the
                            ' timer so that a changed interval takes effect promptly. Any other
                            ' item is written to the channel looked up by that name.
                            If bs.Contains(item) Then
                                bt(bs.IndexOf(item)) = s
                                theTimer.Interval = 0.1
                                theTimer.Start()
                            Else
                                extd.sendStrToCh(d.dat.lookup(item, True), s)
                            End If
                    End Select
                Catch ex As Exception
                    Tracer(ex.Message, 0)
                End Try
                result = PokeResult.Processed
        End Select
        Return result
    End Function
    Public Function createRes(ByVal s As String) As DdeServer.RequestResult
        ' The NUL terminator is appended before ASCII encoding, which gives text results the
        ' trailing zero that OnPoke strips on the way in.
        Return New DdeServer.RequestResult(System.Text.Encoding.ASCII.GetBytes(s & CChar(vbNullChar)))
    End Function

    Protected Overrides Function OnRequest(ByVal conversation As DdeConversation, ByVal item As String, ByVal format As Integer) As RequestResult
        Dim result As RequestResult = RequestResult.NotProcessed
        Try
            If Array.IndexOf(bu, format) > -1 Then 'formats of advisefrom this guy
                ' The channel list is joined with the bt(0) separator, and array channels report
                ' their entry count as len \ 4 (40 gives 10). The terminal item returns the
                ' buffered input plus a zero byte and then clears the buffer, or just a terminator
                ' when the buffer is empty.
                Select Case item
                    Case (ac.bt(56))
                        Dim clist As New List(Of String)
                        Dim c As extch
                        For Each c In d.dat.ch
                            clist.Add(c.name)
                        Next
                        result = createRes(joinc(clist, bt(0))) 'ddeseparator
                    Case (ac.bt(10)), (ac.bt(44)), (bt(30)), (ac.bt(15)), (ac.bt(18)), (ac.bt(3))
                        result = createRes(extd.mainform.request(item))
                    Case ac.bt(32)
                        result = createRes(CStr(extd.propclk))
                    Case ac.bt(48)
                        If extd.terminalinput.Count = 0 Then
                            Return createRes(String.Empty)
                        End If
                        extd.terminalinput.Add(0)
                        result = New DdeServer.RequestResult(extd.terminalinput.ToArray)
                        extd.terminalinput.Clear()
                    Case Else
                        Dim match As Match = Regex.Match(item, ac.bt(31))
                        If match.Success Then
                            Dim nam As String = match.Groups(1).Value
                            Dim ref As extch = d.dat.lookup(nam, True)
                            If ref.arrayC > -1 Then
                                With d.dat.array(ref.arrayC)
                                    result = createRes(String.Format("type: {0},propt.addr: {1},entries: {2}", .type, .propPtr, .len \ 4))
                                End With
                            Else
                                result = createRes(String.Format("type: {0},propt.addr: {1}", [Enum].GetName(GetType(extch.typeE), ref.type), ref.addr))
                            End If
                        Else
                            ' A one-shot read returns data only when the item has no trigger
                            ' channel; otherwise the result stays NotProcessed. A non-Nothing
                            ' string from init is returned as the reply text.
                            Dim av As New aviseC
                            Dim s As String = av.init(conversation.Topic, item)
                            If s Is Nothing Then
                                If av.trigCh Is Nothing Then result = New RequestResult(av.result(format))
                            Else
                                result = createRes(s)
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Any exception is answered with an error text instead of failing the request.
            Return createRes("error in advise " & item)
        End Try
        Return result
    End Function

    Protected Overrides Function OnAdvise(ByVal topic As String, ByVal item As String, ByVal format As Integer) As Byte()
        ' The aviseC used here was stored by OnStartAdvise under the topic and item joined
        ' together.
        Return If(Array.IndexOf(bu, format) > -1, avisel(topic & item).result(format), Nothing)
    End Function
    Public Overrides Sub Register()
        MyBase.Register()
        ' The timer runs only while the service is registered and is stopped before unregistering,
        ' so no advise ticks happen outside registration.
        theTimer.Start()
    End Sub


    Public Overrides Sub Unregister()
        theTimer.Stop()
        MyBase.Unregister()
    End Sub


    Protected Overrides Function OnBeforeConnect(ByVal topic As String) As Boolean
        ' Returning True accepts a connection for every topic.
        Return True
    End Function
    Protected Overrides Sub OnAfterConnect(ByVal conversation As DdeConversation)

    End Sub

    Protected Overrides Sub OnDisconnect(ByVal conversation As DdeConversation)
    End Sub
End Class
