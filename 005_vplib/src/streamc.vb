Imports vpwidget
Imports vpwidget.globals
Public Class StreamC

    Public StreamThread As Threading.Thread

    ' ===============================================================
    ' opens an internet session
    ' initializes an application's use of the Win32 internet functions
    ' see http://msdn2.microsoft.com/library/aa385096.aspx
    ' ===============================================================
    Private Declare Function InternetOpen Lib "wininet.dll" Alias "InternetOpenA" (ByVal p0 As String, ByVal p1 As Integer, ByVal p2 As String, ByVal p3 As String, ByVal p4 As Integer) As Integer

    '
    ' obtains a connection handle based on the internet handle that has
    ' been previously initialized by a call to InternetOpen
    '
    ' see http://msdn2.microsoft.com/library/aa384363.aspx
    Private Declare Function InternetConnect Lib "wininet.dll" Alias "InternetConnectA" (ByVal p0 As Integer, ByVal p1 As String, ByVal p2 As Integer, ByVal p3 As String, ByVal p4 As String, ByVal p5 As Integer, ByVal p6 As Integer, ByVal p7 As Integer) As Integer

    ' ===============================================================
    ' closes internet handles
    ' see http://msdn.microsoft.com/library/en-us/wininet/wininet/internetclosehandle.asp
    ' ===============================================================
    Private Declare Function InternetCloseHandle Lib "wininet.dll" (ByVal p0 As Integer) As Integer


    ' ===============================================================
    ' downloads a file
    ' the first argument is the handle returned by a InternetConnect call
    ' ===============================================================
    Private Declare Function FtpGetFile Lib "wininet.dll" Alias "FtpGetFileA" (ByVal p0 As Integer, ByVal p1 As String, ByVal p2 As String, ByVal p3 As Boolean, ByVal p4 As Integer, ByVal p5 As Integer, ByVal p6 As Integer) As Boolean


    ' ===============================================================
    ' uploads a file
    ' the first argument is the handle returned by a InternetConnect call
    ' ===============================================================
    Private Declare Function FtpPutFile Lib "wininet.dll" Alias "FtpPutFileA" (ByVal p0 As Integer, ByVal p1 As String, ByVal p2 As String, ByVal p3 As Integer, ByVal p4 As Integer) As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        cb.ftphost = ftpHost.Text
        cb.ftpPath = ftpPath.Text
        cb.ftpUser = ftpUser.Text
        cb.ftpPass = ftpPass.Text
        cb.ftpUpdate = secT.Text
        cb.saveFile = saveFileT.Text
        cb.executeFile = executeFile.Text
        cb.Save()

        ' The settings above are saved even when no job is chosen.
        If Not (SaveC.Checked Or UploadC.Checked Or ExecuteC.Checked) Then Exit Sub

        start(vali(secT.Text) * 1000, False)

        Me.Close()
    End Sub
    Dim strt As Boolean = False
    Dim strtt As Integer = 0
    Dim strtsave As Boolean
    Public Sub start(ByVal st As Integer, ByVal sv As Boolean)
        ' The interval is in milliseconds and never below 1000, so 30 seconds gives 30000 while 0
        ' or blank text gives 1000.
        strtt = Math.Max(st, 1000)
        strt = True
        strtsave = sv

        fileio.samplen = 0

        ' If a loop is already running, only the interval and log flag set above change, and that
        ' loop picks them up on its next pass.
        If Not (StreamThread Is Nothing) AndAlso StreamThread.IsAlive Then
            Exit Sub
        End If
        StreamThread = New Threading.Thread(AddressOf Stream)
        StreamThread.Priority = Threading.ThreadPriority.BelowNormal
        StreamThread.IsBackground = True
        StreamThread.Start()

    End Sub

    Public Sub Stream()
        Dim elapsed As TimeSpan
        Dim stDt As Date
        While strt

            Try

                stDt = System.DateTime.Now

                If strtsave Then
                    ' -ti: the command line's log ends at its end time.
                    If vplib.Globals.startupopt.endsec > Date.MinValue AndAlso Date.Now >= vplib.Globals.startupopt.endsec Then Exit While
                    ' PropScope's log waits for the card: its frame time is set once its cfg is in and its settings went out,
                    ' triggot once a frame came.
                    If extd.mode <> 1 OrElse (extd.timeFrame > 0 AndAlso extd.triggot <> 0) Then fileio.doSave(vplib.Globals.startupopt.logf, 2, False)
                End If
                ' The checkbox states are read on every pass, so changing them affects the next
                ' pass of a running loop.
                If SaveC.Checked Then
                    ' The last argument is True when append is off.
                    fileio.doSave(extd.makeFileLong(extd.datadir, cb.saveFile), 0, Not cb.appendFile)
                End If

                If UploadC.Checked Then
                    ' This uploads the file just saved, under the remote name held in ftpPath.
                    ftpUpdate(extd.makeFileLong(extd.datadir, cb.saveFile), cb.ftpPath)
                End If

                If ExecuteC.Checked Then
                    execute(extd.makeFileLong(extd.datadir, cb.executeFile))
                End If

                elapsed = System.DateTime.Now - stDt
                ' Sleep only what is left of the interval, so 30000 ms minus a 4500 ms pass sleeps
                ' 25500 ms; a pass that overruns waits 20 ms.
                Dim st As Integer = strtt - elapsed.TotalMilliseconds
                If st < 0 Then
                    st = 20
                End If
                Threading.Thread.Sleep(st)

            Catch ex As Exception
                ' When the application is shutting down the loop ends silently; otherwise it stops
                ' repeating and reports the error once.
                If Not extd.running Then Exit While

                strt = False
                extd.msg("Error while streaming to ftp : " & ex.Message, "Error while emailing")
            End Try

        End While

    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click, Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub secT_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles secT.Leave
        Dim t As Integer
        t = vali(secT.Text)
        ' Values outside 10 to 10000 seconds are reset to 10, so 5 or 20000 both become 10.
        If t < 10 Or t > 10000 Then t = 10
        secT.Text = t.ToString
    End Sub


    Private Sub execute(ByRef username As String)
        Dim res As String = username.Substring(0, username.LastIndexOf("@"))
    End Sub

    Private Sub ftpUpdate(ByRef username As String, ByRef filepath As String)
        Dim ft As Integer
        Dim inet As Integer = InternetOpen("ic.blogr", 1, vbNullString, vbNullString, 0)
        ' Port 0 means the service's default port, and service 1 is FTP.
        ft = InternetConnect(inet, cb.ftphost, 0, cb.ftpUser, cb.ftpPass, 1, 0, 0)
        Try
            Dim lf As Boolean = FtpPutFile(ft, username, filepath, 0, 0)
        Catch ex As Exception
            extd.errTrace(ex)
        End Try
        ' Both handles are closed even if the upload throws, the connection before the session it
        ' came from.
        InternetCloseHandle(ft)
        InternetCloseHandle(inet)
    End Sub

    Private Sub BrowseS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseS.Click
        saveFileT.Text = vplib.Globals.savefile(extd.datadir, saveFileT.Text, "", True)
    End Sub

    Private Sub BrowseE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseE.Click
        executeFile.Text = vplib.Globals.savefile(extd.datadir, executeFile.Text, "*.bat" + Chr(0) + ".bat", True)
    End Sub

    Private Sub AppendC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppendC.CheckedChanged
        ' This is stored straight away, so Cancel does not undo it.
        cb.appendFile = AppendC.Checked
    End Sub

    ''' <summary>
    ''' The fields are reloaded from the saved settings each time the form gets focus.
    ''' </summary>
    Private Sub StreamC_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ftpHost.Text = cb.ftphost
        ftpPath.Text = cb.ftpPath
        ftpUser.Text = cb.ftpUser
        ftpPass.Text = cb.ftpPass
        secT.Text = cb.ftpUpdate
        saveFileT.Text = cb.saveFile
        executeFile.Text = cb.executeFile
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
