Imports vpwidget

''' <summary>
''' The program's start (the project's StartupObject). The first word of the command line picks the
''' main window: "propscope" starts PropScope (mode 1), "ezlog" the logger EZLog (mode 2), anything
''' else the Propeller tool m1 (mode 0); the rest are the options fileio.parseCommandLine reads.
''' </summary>
Public Module Program
    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(start(Environment.GetCommandLineArgs(), Application.StartupPath))
    End Sub

    ''' <summary>
    ''' Sets the program going from the folder appdir for the window args names (args(0) is the
    ''' program, as in GetCommandLineArgs) and returns that window, not shown yet.
    ''' </summary>
    Public Function start(ByVal args() As String, ByVal appdir As String) As Form
        Dim l As New List(Of String)(args)
        Dim mode As Integer = 0
        If l.Count > 1 Then
            Select Case l(1).ToLower
                Case "propscope"
                    mode = 1
                    l.RemoveAt(1)
                Case "ezlog"
                    mode = 2
                    l.RemoveAt(1)
            End Select
        End If
        Globals.init()
        extd.running = True
        extd.mode = mode
        extd.mode2 = 0
        extd.weburl = My.Settings.weburl
        extd.initfirm(appdir, My.Application.Info.ProductName)

        linkG = New linkerc
        vlib = New Widget_Library
        clientl = New Dictionary(Of String, ddeClientC)
        avisel = New Dictionary(Of String, aviseC)
        changed = New Dictionary(Of String, Object)
        prevent = New List(Of String)
        globalgfx = Graphics.FromImage(New Bitmap(1, 1))
        bfont = New Font(SystemFonts.DefaultFont, FontStyle.Regular)
        bufont = New Font(bfont, FontStyle.Underline)
        bifont = New Font(bfont, FontStyle.Italic)
        bbifont = New Font(bfont, FontStyle.Bold Or FontStyle.Italic)
        biufont = New Font(bfont, FontStyle.Italic Or FontStyle.Underline)

        startupopt = New startupc
        fileio.parseCommandLine(l.ToArray)
        Dim fn As String = startupopt.fn

        Dim f As Form
        Select Case mode
            Case 1
                f = New propscope
            Case 2
                f = New EZLog
            Case Else
                f = New m1
        End Select
        ' The window's Load reads the settings into startupopt (doSettings); this handler runs after
        ' it and puts the command line's file back for runonce to open.
        If fn > String.Empty Then AddHandler f.Load, Sub() startupopt.fn = fn
        ' -lo: once the window is up, the stream loop saves the shown data to that file every second
        ' (m1 starts it in runonce, after showing its first screen; EZLog shows no graph to save).
        If startupopt.logf > String.Empty AndAlso mode = 1 Then AddHandler f.Shown, Sub() stream.start(0, True)
        Return f
    End Function
End Module

Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' The web pages' address (extd.weburl), {0} the page; it points at this machine.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/{0}")>
        Public ReadOnly Property weburl() As String
            Get
                Return CType(Me("weburl"), String)
            End Get
        End Property

        ''' <summary>
        ''' Mono writes a user setting blank unless it was set in this run (its default, a collection
        ''' changed in place such as etc); setting each again makes Save write what it holds.
        ''' </summary>
        Public Overrides Sub Save()
            For Each p As Global.System.Configuration.SettingsProperty In Properties
                If p.Attributes.ContainsKey(GetType(Global.System.Configuration.UserScopedSettingAttribute)) Then Me(p.Name) = Me(p.Name)
            Next
            MyBase.Save()
        End Sub
    End Class
End Namespace
