' A logging form that shows the current device channel values in a text box and appends them as
' CSV rows to a file at a user-chosen interval. Two timers share state: the display tick sets
' nodraw when the packet counter has not moved since its last run, and the log tick skips writing
' while nodraw is set. The combo box selection sets ftpratio and the log timer interval. The file
' path, interval and port are restored from settings at load and saved on close.
Imports System.IO
Imports vpwidget
Imports vpnxt
Imports vppt
Imports vcdll
Public Class EZLog
    Implements vpwidget.mform

    Sub showdialog2(cc As vpwidget.hform) Implements vpwidget.mform.showdialog2
        ' The hform argument is cast to Form, so an implementation that is not a Form throws
        ' InvalidCastException here.
        CType(cc, Form).ShowDialog(Me)
    End Sub

    Function dothis(x As Integer) As Integer Implements mform.dothis

    End Function

    Sub poke(ByVal item As String, ByVal valu As String) Implements mform.poke

    End Sub

    Function request(ByVal item As String) As String Implements mform.request
        Return String.Empty
    End Function

    Function geth() As String Implements mform.geth
        ' Reports the current device name followed by its port name.
        Return d.name + ", " + d.portd.name
    End Function

    Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean Implements mform.setv

    End Function
    Private lastpacketn As Integer
    Private lastdrawn As Integer
    Private theFilepath As String
    Private ftpratio As Double
    Private nodraw As Boolean

    Private Sub connectt(ByVal b As Object, ByVal c As System.EventArgs) Handles startB.Click
        extd.connectProp(False)
    End Sub

    Private Sub disconnectt(ByVal b As Object, ByVal c As System.EventArgs) Handles stopB.Click
        extd.disconnectProp()
    End Sub

    ' adapted from drawtable
    Private Sub displaytext(ByVal b As Object, ByVal c As System.EventArgs) Handles displayT.Tick
        Try
            ' first, check if anything changed; if not, do nothing
            nodraw = d.com.packetn = lastpacketn
            If nodraw Then
                ' packet number has not increased, thus values have not changed
                probS.Text = String.Empty
                statusT.Text = String.Empty
                Exit Sub
            Else
                ' "-" marks that periodic logging is off (ratio 0), and "X" marks that it is on.
                statusT.Text = If(ftpratio = 0, "-", "X")
            End If
            lastpacketn = d.com.packetn
            Dim txt As String = String.Empty
            ' Starting from the box top plus a fixed margin, one font height is added per channel,
            ' e.g. Top 20 with 3 channels of height 15 gives 20+90+45=155 as the form's minimum
            ' height.
            Dim txtheight As Integer = textB.Top + 90 ' dependence on status toolstrip not good, but no time for "properly"
            With textB
                For Each par As extch In d.dat.ch
                    txt += String.Format("{0}:{1}/{2}{3}", par.name, par.inbase(True), par.getdbl(), vbCrLF)
                    txtheight = txtheight + .Font.Height
                Next
                .SuspendLayout()
                .Text = txt
                .ResumeLayout()
            End With
            ' Assigning only on change avoids resetting the form's size constraint on every tick.
            If mf.MinimumSize.Height <> txtheight Then
                mf.MinimumSize = New Size(mf.MinimumSize.Width, txtheight)
            End If
        Catch ex As Exception
            ' The timer is paused while errmsg handles the exception and resumed afterwards, so
            ' further ticks do not fire during that handling.
            displayT.Enabled = False
            extd.errmsg(ex, "exception in EZLog, displaytext", String.Empty)
            displayT.Enabled = True
        End Try
    End Sub


    Private Sub openfnameT()
        ' The tag keeps the full path for openlink, while the visible text shows only the file
        ' name.
        linkT.Tag = theFilepath
        linkT.Text = fnameT.Text
    End Sub

    Private Sub updatelog(ByVal b As Object, ByVal c As System.EventArgs) Handles updateT.Tick
        If nodraw Then Exit Sub
        Try
            Dim l As New List(Of String)
            ' A missing or empty file gets a header row ("time" plus channel names) instead of
            ' data, so the first tick on a new file writes no values.
            Dim append As Boolean = (File.Exists(theFilepath) AndAlso New FileInfo(theFilepath).Length > 0)
            Dim tt = DateTime.Now
            Dim fst As String
            ' At the 0.1 s interval, the tenth of a second is appended, e.g. 450 ms adds "_4", so
            ' rows within the same second stay distinct.
            If ftpratio = 0.1 Then
                fst = String.Format("{0}_{1}", tt, tt.Millisecond \ 100)
            Else
                fst = String.Format("{0}", tt)
            End If
            l.Add(If(append, fst, "time"))
            For Each par As extch In d.dat.ch
                l.Add(If(append, par.inbase(True), par.name))
            Next
            ' The file is opened and closed on every tick, so no handle is held between writes.
            Dim m As StreamWriter = New StreamWriter(theFilepath, append)
            m.WriteLine(joinc(l, ","))
            m.Close()
        Catch ex As Exception
            ' A failed write only shows a status message, and that row is lost.
            probS.Text = "updatet-error"
        End Try

    End Sub

    ' save filename, startrecording, port to settings
    Private Sub closeform(ByVal b As Object, ByVal c As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        My.Settings.saveFile = theFilepath
        My.Settings.ftpUpdate = ftpratio.ToString
        My.Settings.port = d.portd.cfg()
        My.Settings.Save()
        ' The modal ezlog2 dialog is shown after the settings are saved and before the form
        ' finishes closing.
        Using l As New ezlog2
            l.ShowDialog(Me)
        End Using
        ' Lets the threads that loop while the program runs end, as m1 and propscope do on close.
        extd.running = False
    End Sub

    Private Sub wln(s As String)
        System.Console.Out.WriteLine(s)
    End Sub

    Private Sub EZLog_Load(ByVal b As Object, ByVal c As System.EventArgs) Handles MyBase.Load
        Try
            wln("Load: Started")
            Globals.mf = Me
            extd.mainform = Me
            extd.mtitle = String.Format("{0} Version {1}.{2}.{3}", My.Application.Info.ProductName, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
            extd.switchdevice("com1", "TCP Receive")
            ' Restores the port configuration that closeform saved.
            d.portd = portd.findcfg(My.Settings.port)
            PortManager.init(mainF, Nothing)
            PortManager.updateport()
            Me.Text = extd.mtitle
            Globals.permi = 11

            ' The saved interval is mapped to a combo index using the same thresholds as
            ' selectedratio, e.g. "60" selects index 2, and values below 0.1 select index 0
            ' (logging off). Setting the index raises changetimer, which starts the log timer.
            Dim ftpr = vpwidget.globals.val(My.Settings.ftpUpdate)
            If ftpr >= 3600 Then
                whenB.SelectedIndex = 1
            ElseIf ftpr >= 60 Then
                whenB.SelectedIndex = 2
            ElseIf ftpr >= 1 Then
                whenB.SelectedIndex = 3
            ElseIf ftpr >= 0.1 Then
                whenB.SelectedIndex = 4
            Else
                whenB.SelectedIndex = 0
            End If
            theFilepath = My.Settings.saveFile
            Dim dir = extd.getdir(theFilepath)
            ' The path falls back to vpdata1.csv in My Documents when the saved folder is missing,
            ' empty or "d".
            If Not IO.Directory.Exists(dir) Or dir = "d" Or dir = String.Empty Then
                theFilepath = Globals.pcmb(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "vpdata1.csv")
            End If
            fnameT.Text = Path.GetFileName(theFilepath)
            openfnameT()
        Catch ex As Exception
            extd.errmsg(ex, "Exception in EZLog_Load", String.Empty)
        End Try

    End Sub

    Private Sub openlink(ByVal b As Object, ByVal c As System.EventArgs) Handles linkT.Click
        Dim s As String = CStr(linkT.Tag)
        ' The file is launched through the shell with its associated program, but only if it
        ' already exists.
        If File.Exists(s) Then
            Process.Start(CStr(linkT.Tag))
        End If
    End Sub

    Private Sub choosefile(ByVal b As Object, ByVal c As System.EventArgs) Handles fnameT.Click
        Dim s As String = Globals.savefile(String.Empty, theFilepath, String.Empty, True)
        ' An empty result means no file was chosen, so the current path is kept.
        If s = String.Empty Then Exit Sub
        theFilepath = s
        fnameT.Text = Path.GetFileName(s)
        openfnameT()
    End Sub

    ''' <summary>
    ''' Converts the combo index to seconds between log rows, and any index not listed returns the
    ''' default 0.
    ''' </summary>
    Private Function selectedratio() As Double
        Select Case whenB.SelectedIndex
            Case 1
                Return 3600
            Case 2
                Return 60
            Case 3
                Return 1
            Case 4
                Return 0.1
            Case 0
                Return 0
        End Select
    End Function

    Private Sub changetimer(ByVal b As Object, ByVal c As System.EventArgs) Handles whenB.SelectedIndexChanged
        ftpratio = selectedratio()
        updateT.Stop()
        updateT.Enabled = ftpratio > 0
        If updateT.Enabled Then
            ' The value is converted to milliseconds, e.g. 0.1 gives 100 and 3600 gives 3,600,000.
            updateT.Interval = CInt(ftpratio * 1000)
            updateT.Start()
        End If
        openfnameT()
    End Sub
    Sub settitle(ByVal t As String) Implements mform.settitle
        Me.Text = t
    End Sub

End Class
