Imports System.Threading

''' <summary>A dialog or panel the main window hosts; it raises hclose once it has closed.</summary>
Public Interface hform
    Event hclose()
    Sub close()
    Sub load()
    Sub focus()
End Interface

''' <summary>A main window of the program (extd.mainform).</summary>
Public Interface mform
    ''' <summary>Shows a hosted dialog modally with this window as owner.</summary>
    Sub showdialog2(ByVal cc As hform)
    ''' <summary>Runs the window's command number x.</summary>
    Function dothis(ByVal x As Integer) As Integer
    ''' <summary>DDE poke: sets item to valu.</summary>
    Sub poke(ByVal item As String, ByVal valu As String)
    ''' <summary>DDE request: the value of item as text.</summary>
    Function request(ByVal item As String) As String
    ''' <summary>Sets variable varp to v; True when done.</summary>
    Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean
    Sub settitle(ByVal t As String)
    ''' <summary>Status header text (device and port).</summary>
    Function geth() As String
End Interface

''' <summary>
''' Modal progress dialog: run shows it while a worker runs on its own thread, then hands the result
''' (1 the work returned True, 0 False or it failed, -1 it timed out) to st.ongoodui (set by the work,
''' used once) and to done, both on the caller's thread.
''' </summary>
Public Class ProgressD
    Inherits Form

    Public Delegate Function workD() As Boolean
    Public Delegate Sub doneD(ByRef v As Integer)

    Public Enum opt
        ''' <summary>No timeout: wait until the work ends.</summary>
        block = -1
    End Enum

    Public Class stC
        ''' <summary>Called with the result once the work has ended.</summary>
        Public ongoodui As doneD
    End Class

    Public Shared st As New stC
    Private Shared cur As ProgressD

    Private lbl As New Label
    Private bar As New ProgressBar
    Private result As Integer
    Private finished As Boolean
    Private worker As Thread

    Private Sub New(ByVal title As String, ByVal msg As String)
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 70)
        lbl.SetBounds(10, 8, 340, 20)
        lbl.Text = msg
        bar.SetBounds(10, 36, 340, 20)
        Controls.Add(lbl)
        Controls.Add(bar)
    End Sub

    ''' <summary>
    ''' Runs work with the dialog shown modally over owner; timeout is in ms (or opt.block). done gets
    ''' the result afterwards.
    ''' </summary>
    Public Shared Sub run(ByVal owner As Control, ByVal title As String, ByVal timeout As Integer, ByVal work As workD, ByVal msg As String, ByVal done As doneD)
        Dim p As New ProgressD(title, msg)
        cur = p
        AddHandler p.Shown, Sub() p.start(work, timeout)
        Try
            p.ShowDialog(owner)
        Finally
            cur = Nothing
        End Try
        Dim v As Integer = p.result
        p.Dispose()
        Dim g As doneD = st.ongoodui
        st.ongoodui = Nothing
        If g IsNot Nothing Then g(v)
        If done IsNot Nothing Then done(v)
    End Sub

    Private Sub start(ByVal work As workD, ByVal timeout As Integer)
        worker = New Thread(Sub()
                                Dim r As Integer
                                Try
                                    r = If(work(), 1, 0)
                                Catch ex As ThreadAbortException
                                    Return
                                Catch ex As Exception
                                    Tracer("ProgressD: " & ex.Message, 1)
                                End Try
                                Try
                                    BeginInvoke(New Action(Sub() finish(r)))
                                Catch ex As InvalidOperationException
                                End Try
                            End Sub)
        worker.IsBackground = True
        worker.Start()
        If timeout > 0 Then
            Dim t As New Windows.Forms.Timer
            t.Interval = timeout
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   If finished Then Return
                                   worker.Abort()
                                   finish(-1)
                               End Sub
            t.Start()
        End If
    End Sub

    Private Sub finish(ByVal r As Integer)
        If finished Then Return
        finished = True
        result = r
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Progress of the running work: s replaces the text (Nothing or empty keeps it); v &gt; 0
    ''' advances the bar by v percent, v &lt; 0 sets it to -v percent.
    ''' </summary>
    Public Shared Sub upd(ByVal s As String, ByVal v As Integer)
        Dim p As ProgressD = cur
        If p Is Nothing OrElse Not p.IsHandleCreated Then Return
        Try
            p.BeginInvoke(New Action(Sub()
                                         If s > String.Empty Then p.lbl.Text = s
                                         If v > 0 Then
                                             p.bar.Value = (p.bar.Value + v) Mod (p.bar.Maximum + 1)
                                         ElseIf v < 0 Then
                                             p.bar.Value = Math.Min(-v, p.bar.Maximum)
                                         End If
                                     End Sub))
        Catch ex As InvalidOperationException
        End Try
    End Sub
End Class
