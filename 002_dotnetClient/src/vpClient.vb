Imports System.Text
Imports NDde
Imports NDde.Client

Namespace Global.vpClient

    ''' <summary>
    ''' Client side of the program's DDE server: each call returns the status text the form shows,
    ''' and each hot-link update is raised as advise. Formats as the server makes them: 1 text,
    ''' 11 formatted text, 12 packed 32-bit integers.
    ''' </summary>
    Public Class Main
        ' The server registers Globals.newname ("vp") and takes aviseTables.modes as topics, "vp" first.
        Public service As String = "vp"
        Public topic As String = "vp"
        Public timeout As Integer = 5000
        ' A command waits as long as the server's longest link job (a build and load, 30 s).
        Public exectimeout As Integer = 30000
        Private client As DdeClient
        Private lastStatus As String = String.Empty

        Public Event advise(ByVal b() As Byte, ByVal format As Integer)

        Public Sub New()
        End Sub

        Public Sub New(ByVal service As String, ByVal topic As String)
            Me.service = service
            Me.topic = topic
        End Sub

        Public Function connect() As String
            Return run(Sub()
                           Dim c As New DdeClient(service, topic)
                           AddHandler c.Advise, AddressOf onAdvise
                           AddHandler c.Disconnected, AddressOf onDisconnected
                           c.Connect()
                           If client IsNot Nothing Then client.Disconnect()
                           client = c
                       End Sub, "connected to " & service & "|" & topic)
        End Function

        Public Function disconnect() As String
            Return run(Sub()
                           Dim c As DdeClient = need()
                           client = Nothing
                           c.Disconnect()
                       End Sub, "disconnected")
        End Function

        Public Function execute(ByVal command As String) As String
            Return run(Sub() need().Execute(command, exectimeout), "executed " & command)
        End Function

        Public Function poke(ByVal item As String, ByVal data As String) As String
            Return run(Sub() need().Poke(item, Encoding.ASCII.GetBytes(data & vbNullChar), 1, timeout), "poked " & item)
        End Function

        Public Function startAdvise(ByVal item As String, ByVal format As Integer) As String
            Return run(Sub() need().StartAdvise(item, format, True, timeout), "advising " & item)
        End Function

        Public Function stopAdvise(ByVal item As String, ByVal format As Integer) As String
            Return run(Sub() need().StopAdvise(item, timeout), "stopped advising " & item)
        End Function

        ''' <summary>The reply's bytes, or Nothing when the request failed (getlastStatus tells why).</summary>
        Public Function request(ByVal item As String, ByVal format As Integer) As Byte()
            Dim b() As Byte = Nothing
            run(Sub() b = need().Request(item, format, timeout), "requested " & item)
            Return b
        End Function

        ''' <summary>Format 12 gives its integers separated by commas; other formats are text up to the NUL.</summary>
        Public Function decode(ByVal b() As Byte, ByVal format As Integer) As String
            If b Is Nothing Then Return String.Empty
            If format = 12 AndAlso b.Length Mod 4 = 0 Then
                Dim v(b.Length \ 4 - 1) As String
                For i As Integer = 0 To v.Length - 1
                    v(i) = BitConverter.ToInt32(b, i * 4).ToString()
                Next
                Return String.Join(",", v)
            End If
            Dim n As Integer = Array.IndexOf(b, CByte(0))
            Return Encoding.ASCII.GetString(b, 0, If(n < 0, b.Length, n))
        End Function

        Public Function getlastStatus() As String
            Return lastStatus
        End Function

        Private Function need() As DdeClient
            If client Is Nothing Then Throw New DdeException("not connected")
            Return client
        End Function

        Private Function run(ByVal job As Action, ByVal done As String) As String
            Try
                job()
                lastStatus = done
            Catch ex As DdeException
                lastStatus = ex.Message
            End Try
            Return lastStatus
        End Function

        Private Sub onAdvise(ByVal sender As Object, ByVal e As DdeAdviseEventArgs)
            RaiseEvent advise(e.Data, e.Format)
        End Sub

        Private Sub onDisconnected(ByVal sender As Object, ByVal e As DdeDisconnectedEventArgs)
            If e.IsServerInitiated AndAlso sender Is client Then
                client = Nothing
                lastStatus = "disconnected by the server"
            End If
        End Sub
    End Class

End Namespace
