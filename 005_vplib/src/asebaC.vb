' Connects to a robot through BotInterface, loads a program file, then streams its live values in
' the background. loadimg starts the dolater worker thread and waits up to about a second for a
' status in load_returncode and load_str. It then turns that status into the load or compile
' result on d.lresult. After a successful load the worker keeps running while run is True. It
' turns coded values from the robot into characters for the extd terminal ring buffer and copies
' the other values into dat.vals. Compile and reset do no work here and report success.
Imports System.Linq
Imports vpwidget.globals

Public Class asebaC : Inherits vpwidget.compilerC
    ''' <summary>
    ''' Text table that codes 1000 to 1999 and codes from 2000 upward select from, by their offset.
    ''' </summary>
    Public strs As New List(Of String)
    Public da As BotInterface.BotInterfaceC
    Public Shared text As String = "thymio-II "
    Dim prev As List(Of String) = New List(Of String)
    Dim prevstr As String
    Public run As Boolean
    Public Delegate Sub DoinStuffHandler(ByVal n As Integer)
    Public Event DoinStuff As DoinStuffHandler
    Public varl As String
    Dim th As System.Threading.Thread
    ''' <summary>
    ''' Written by the worker thread and polled by loadimg: 0 means no answer yet, 1 connect
    ''' failure, 2 load failure, 3 loaded and streaming.
    ''' </summary>
    Dim load_returncode As Integer
    Dim load_str As String

    Public Sub New()
        whenshown = "connect(port) : self.load(filename)"

        ext = ".aseba"
        id = 256
        hidemenu = True
        noconnect = False
        RaiseEvent DoinStuff(1)
        doconfig = True
        haslivevalues = True
        initvar = "FolderBrowserDialog"
    End Sub
    Public Overrides Function getDocs() As Boolean

        Return False
    End Function

    Public Overrides Function loadimg(ByVal mode As Integer) As Boolean
        ' A previous worker is first told to stop by clearing run, given 20 ms to leave its loop
        ' and clear th, and aborted if th is still set.
        If th IsNot Nothing Then
            run = False
            System.Threading.Thread.Sleep(20)
            If th IsNot Nothing Then
                Try
                    th.Abort()
                Catch ex As Exception

                End Try
            End If
        End If

        th = New System.Threading.Thread(AddressOf dolater)
        th.Priority = Threading.ThreadPriority.BelowNormal
        th.IsBackground = True

        run = True
        load_returncode = 0
        th.Start()
        ' Polls up to 101 times at 10 ms, so about one second, and leaves as soon as the worker
        ' reports a nonzero code.
        For i As Integer = 0 To 100
            System.Threading.Thread.Sleep(10)
            If load_returncode > 0 Then Exit For
        Next

        d.lresult.Compile.msg = String.Empty
        d.lresult.load = String.Empty
        ' Only code 3 returns True; a timeout also aborts the worker that never answered.
        Select Case load_returncode
            Case 0
                d.lresult.Compile.Error = "aseba connect or load Timeout"
                Try
                    th.Abort()
                Catch ex As Exception

                End Try

            Case 1
                d.lresult.load = load_str
            Case 2

                d.lresult.Compile.Error = load_str
                Dim mat As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(load_str, "line ([0-9]*), column [0-9]* : (.*)")
                If mat.Success And System.IO.File.Exists(fn) Then
                    Dim linenumber As Integer = vali(mat.Groups(1).Value) + 14
                    d.lresult.Compile.Error = mat.Groups(2).Value
                    Dim lines As String() = System.IO.File.ReadAllLines(d.fn)

                    d.lresult.Compile.l1 = lines(linenumber - 1)
                    d.lresult.Compile.l2 = lines(linenumber)
                    If linenumber + 1 < lines.Length Then d.lresult.Compile.l3 = lines(linenumber + 1)
                    d.lresult.Compile.line = 12
                End If
            Case 3
                Return True
        End Select
        Return False


    End Function
    Dim botH As Integer
    Private Sub dolater()
        Dim prevexe As Integer
        da = New BotInterface.BotInterfaceC
        Dim fn As String = d.fn
        ' Drops the first three characters of the port name and prefixes the rest with
        ' "ser:name=".
        Dim port As String = "ser:name=" & d.portd.port.Substring(3)
        If Not da.connect(port) Then
            load_str = da.geterr()
            load_returncode = 1
        ElseIf Not da.load(fn) Then
            load_str = da.geterr()
            load_returncode = 2
        Else
            load_str = da.desc.Replace(vblf, vbCrLf)
            load_returncode = 3

            Do While run
                System.Threading.Thread.Sleep(10)


                ' botH remembers the last paused value, so polling is skipped only while paused
                ' stays at the same nonzero value.
                If extd.paused <> 0 AndAlso extd.paused = botH Then Continue Do
                botH = extd.paused
                Dim vals(10) As Integer
                Dim k As Integer
                Try
                    da.getv2(vals, 1, 92, 2)
                    ' vals(0) carries a command code and vals(1) its argument; a command is acted
                    ' on only when the code differs from the one seen last.
                    If vals(0) <> prevexe Then
                        prevexe = vals(0)
                        ' Codes above 4000 lose 4000, so 2 and 4002 both mean code 2 while still
                        ' counting as a change against each other.
                        Dim n As Integer = If(prevexe > 4000, prevexe - 4000, prevexe)
                        Dim str As String
                        Select Case n
                            Case 2
                                str = vals(1).ToString
                            Case 4
                                str = chr(vals(1))
                            Case 5
                                ' Sends a marker followed by the argument's high and low byte,
                                ' e.g. 300 gives chr(2), chr(1), chr(44).
                                str = chr(2) & chr(vals(1) \ 256) & chr(vals(1) Mod 256)
                            Case 6
                                str = chr(17) & chr(vals(1))
                            Case 1000 To 1999
                                n -= 1000
                                str = If(n < strs.Count, strs(n), String.Empty)
                                str = chr(11) & str & chr(17) & chr(2) & vals(1).ToString & chr(17) & chr(1)
                            ' Codes outside the listed cases index strs from 2000, and an index
                            ' outside the table yields an empty string, e.g. code 3 gives -1997.
                            Case Else
                                n -= 2000
                                str = If(n >= 0 AndAlso n < strs.Count, strs(n), String.Empty)
                        End Select

                        For Each ch As Char In str
                            ' terminalIn is used as a 5000-slot ring buffer; termIdx wraps to 0
                            ' after slot 4999.
                            extd.terminalIn(extd.termIdx) = asc(ch)
                            extd.termIdx = (extd.termIdx + 1) Mod 5000
                        Next
                    End If
                    com.updateidx()

                    ' Copies intspacket - 1 values starting at vals(2); on leaving the loop k
                    ' equals intspacket - 1, so extd.endms goes into the slot right after them.
                    For k = 0 To dat.intspacket - 2
                        dat.vals(dat.nowintidx + k) = vals(k + 2)
                    Next
                    dat.vals(dat.nowintidx + k) = extd.endms
                Catch ex As Exception
                    ex = ex
                End Try

            Loop
        End If
        ' Clearing th lets the next loadimg call see that no worker is left.
        th = Nothing

    End Sub
    Public Overrides Function compile(ByRef didcom As Boolean) As Boolean
        Return True

    End Function
    Public Sub gotError2(sender As Object, e As DataReceivedEventArgs)

    End Sub
    Public Overrides Function doReset() As Boolean

        Return True
    End Function
End Class
