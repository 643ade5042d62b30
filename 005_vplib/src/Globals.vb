' Shared state and helpers for the application: settings kept in my.sMy, file and colour dialogs,
' view tabs, widget type discovery and uploads. init builds extd and the DDE server first;
' gettypes then finds the widget base type in this assembly, and doDlls uses that base type to
' register plugin widgets into widgetl. findViews rebuilds the view tabs from the view folder
' through addTab. newview and leaveview build and tear down the WidgetBgnd held in gr.
' restartclean chains these calls to bring the program back to its first view.
Option Strict Off
Imports System.Drawing
Imports System.Threading
Imports System.Text
Imports VB = Microsoft.VisualBasic
Imports System.Web
Imports vpwidget
Imports System.Net

Public Module Globals
    ''' <summary>
    ''' Windows message that SendMessage can send to a control to turn its redrawing off (wParam 0)
    ''' or back on (wParam 1).
    ''' </summary>
    Public Const WM_SETREDRAW As Integer = &HB
    ' Names of the auto-detect port, the DDE service, the all-views tab and the scale setting.
    Public Const firstport As String = "AUTO", newname As String = "vp", allviews As String = "IDE", plotoption As String = "scale"
    ' Number prefixes as Spin writes them, and the texts for an unknown value and file name.
    Public Const _bin As String = "%", _hex As String = "$", _unk As String = "?", _unknown As String = "unknown"
    ' First character of a file list entry that is a folder.
    Public Const DIR_CUE As Char = "*"c
    ' Set when a connection starts; once the device reports data, the defaults are sent once.
    Public dosync As Boolean

    <System.Runtime.InteropServices.DllImport("user32.DLL", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Public Function SendMessage(ByVal hwnd As IntPtr, _
                                ByVal wmsg As Integer, _
                                ByVal wParam As Integer, _
                                ByVal lparam As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' Start-up options; doSettings fills fn from the saved Spin file name.
    ''' </summary>
    Public Structure startupc
        Public logf As String
        Public run As Boolean
        Public edit As Boolean
        Public rate As Integer
        Public endsec As DateTime
        Public fn As String
    End Structure
    ''' <summary>
    ''' Takes one untyped argument so that a Sub such as setBigR can be passed to Control.Invoke
    ''' with a single parameter.
    ''' </summary>
    Public Delegate Sub doUIThread(ByVal x)

    Public bfont As Font, bfonts As Font, bcfont As Font
    Public bifont As Font, bbifont As Font, biufont As Font
    Public bufont As Font, bbfont As Font, headerf As Font

    Public bfonth As Integer, simaddr As String, bfonth2, bcfonth As Integer
    Public linkG As linkerc
    Public grfile As String
    Public nxt As NKH.MindSqualls.BlockAdapter
    Public prevent As List(Of String)

    Public startupopt As startupc
    Public gtabs As TabControl
    Public ddeserver As ddeServerC
    Public clientl As Dictionary(Of String, ddeClientC)
    Public avisel As Dictionary(Of String, aviseC)
    Public tabmargin As Size

    ''' <summary>
    ''' Creates the block adapter on first use. In auto port mode it is handed a fixed port name
    ''' rather than the port of dd.
    ''' </summary>
    Public Function nxtident(ByVal dd As portd) As String
        If nxt Is Nothing Then nxt = New NKH.MindSqualls.BlockAdapter
        Return nxt.identify(If(extd.portlist.isautomode, "COM10", dd.port))
    End Function
    ''' <summary>
    ''' my.sMy.etc is a flat list of alternating key and value entries, so keys sit at even indexes
    ''' and each value follows its key. The key is lowercased before the search, so lookups ignore
    ''' case. Returns an empty string when no key matches.
    ''' </summary>
    Public Function getETC(ByVal key As String) As String
        Dim i As Integer = 0
        key = key.ToLower
        With my.sMy.etc
            While i < .Count
                If .Item(i) = key Then Return .Item(i + 1)
                i += 2
            End While
        End With
        Return String.Empty
    End Function
    ''' <summary>
    ''' Removes every key/value pair whose key starts with the lowercased prefix, so "plot" also
    ''' removes "plotx" and "plot.y".
    ''' </summary>
    Public Sub clearEtc(ByVal key As String)
        etcDump()
        Dim idx As Integer, l As New List(Of Integer)
        key = key.ToLower
        With my.sMy.etc
            While idx < .Count
                If .Item(idx).StartsWith(key) Then l.Add(idx)
                idx += 2
            End While
            ' Indexes were gathered in rising order. Removing from the highest one down keeps the
            ' lower indexes still to be removed from shifting.
            l.Reverse() 'depends on small ones coming first
            For Each idx In l
                ' The first RemoveAt drops the key; its value then slides into the same index, so
                ' the second RemoveAt drops the value.
                .RemoveAt(idx)
                .RemoveAt(idx)
            Next
        End With
        etcDump()
    End Sub
    Private Sub etcDump()
        Dim idx As Integer, res As String = String.Empty
        With my.sMy.etc
            While idx < .Count
                res &= .Item(idx) & vbCrLf
                idx += 2
            End While
        End With
    End Sub
    ''' <summary>
    ''' Uses the same alternating layout as getETC, with the key lowercased. An existing key is
    ''' rewritten and saved only when its value differs and replace is False. A missing key is
    ''' appended with its value and saved whatever replace is.
    ''' </summary>
    Public Sub setETC(ByVal key As String, ByVal value As String, Optional ByVal replace As Boolean = False)
        Dim i As Integer = 0
        key = key.ToLower
        With my.sMy.etc
            While i < .Count
                If .Item(i) = key Then
                    If .Item(i + 1) = value Or replace Then Exit Sub
                    .Item(i + 1) = value
                    my.sMy.save()
                    Exit Sub
                End If
                i += 2
            End While
            .Add(key)
            .Add(value)
            my.sMy.save()
        End With
    End Sub

    ''' <summary>
    ''' Same alternating key/value layout, but on any string collection, with a case-sensitive key
    ''' and without saving. A missing key is appended at the end.
    ''' </summary>
    Public Sub setMy(ByVal list As Specialized.StringCollection, ByVal key As String, ByVal value As String)
        For i As Integer = 0 To list.Count - 1 Step 2
            If list.Item(i) = key Then
                list.Item(i + 1) = value
                Exit Sub
            End If
        Next
        list.Add(key)
        list.Add(value)
    End Sub
    Public mpscope As propscope
    Public changed As Dictionary(Of String, Object)
    Public globalgfx As Graphics
    Public stmsg As String

    Public sdetail As String, chm As ChEdit
    Public stype As Type, clkz, clkz2 As Integer
    Public gr As UserControl, widgets As vpwidget.wc, vlib As Widget_Library

    Public grlastgraphed As DateTime
    Public tracestats As Boolean
    Public redL As Image, greenL As Image, mylogo As Image
    Public inmsg As Boolean, inerr As Boolean
    Public doevent As Boolean, mf As Form, md As Control, dialogC As Control
    Public statusM, shapeO As Integer
    Public stream As StreamC
    Public vList As List(Of String), vFList As List(Of String)
    Public vfs As FullScreen
    Public mode As Integer
    Public wasConnected As Boolean
    Public mfvp As m1, permi As Integer
    Public manresiz As Boolean
    Public redrawThread As Threading.Thread
    ''' <summary>
    ''' Flags are kept as one whitespace-separated string, and a flag counts as set only if it
    ''' appears there as a whole word.
    ''' </summary>
    Public Function getflag(ByVal f As String) As Boolean
        Return Array.IndexOf(my.sMy.flags.Split(), f) > -1
    End Function

    ''' <summary>
    ''' Drops every copy of f, then appends it once if v is True. Setting a flag twice therefore
    ''' leaves a single entry, and clearing a flag that isn't there changes nothing but the join.
    ''' </summary>
    Public Sub setflag(ByVal f As String, ByVal v As Boolean)
        Dim l As New List(Of String)
        For Each k As String In my.sMy.flags.Split()
            If k <> f Then l.Add(k)
        Next
        If v Then l.Add(f)
        my.sMy.flags = joinc(l, " ")
    End Sub
    ''' <summary>
    ''' Only the scale setting is stored by name. Settings are saved whatever nm is.
    ''' </summary>
    Public Sub savemy(ByVal nm As String, ByVal vl As String)
        Select Case nm
            Case plotoption
                my.sMy.scale = vl
        End Select
        my.sMy.save()
    End Sub
    ''' <summary>
    ''' Any unknown name throws inside the Try and is rethrown as a general exception naming the
    ''' key. Callers get an exception, never an empty string, for a bad key.
    ''' </summary>
    Public Function getstr(ByVal f As String) As String
        Try
            Select Case f
                Case "custom"
                    Return my.sMy.custom
                Case plotoption
                    Return my.sMy.scale
                Case "level"
                    Return my.sMy.level.ToString
                Case "port"
                    Return my.sMy.port
                Case "hwfile"
                    Return my.sMy.hwfile
                Case "runmode"
                    Return my.sMy.runmode.ToString
                Case "spinfile"
                    Return my.sMy.spinFname
                Case "firmdir"
                    Return my.sMy.firmdir
                Case "xbeeports"
                    Return my.sMy.xbeeports
                Case "btports"
                    Return my.sMy.btports
                Case "remote"
                    Return my.sMy.remote
                Case Else
                    Throw New System.Exception("Unknown")
            End Select
        Catch e As System.Exception
            Throw New Exception("Get my key " & f + " failed")
        End Try
    End Function
    ''' <summary>
    ''' Level and run mode are parsed with vali. Names other than the four listed are ignored, but
    ''' the settings are still saved.
    ''' </summary>
    Public Sub setMy(ByVal cc As String, ByVal s As String)
        Select Case cc
            Case "level"
                my.sMy.level = vali(s)
            Case "port"
                my.sMy.port = s
            Case "hwfile"
                my.sMy.hwfile = s
            Case "runmode"
                my.sMy.runmode = vali(s)
        End Select
        my.sMy.save()
    End Sub
    ''' <summary>
    ''' Stores the whole window and connection state at once and saves it, together with the current
    ''' folder from extd.dir.
    ''' </summary>
    Public Sub setMy(ByVal cc As String, ByVal s As System.Drawing.Size, ByVal l As Point, _
                     ByVal p As String, ByVal h As String, ByVal d As String, _
                     ByVal lev As Integer, ByVal rm As Integer)
        my.sMy.custom = cc
        my.sMy.winloc = l
        my.sMy.winsize = s
        my.sMy.port = p
        my.sMy.spinFname = d
        my.sMy.firmdir = d
        my.sMy.hwfile = h
        my.sMy.level = lev
        my.sMy.runmode = rm
        my.sMy.dir = extd.dir
        my.sMy.save()
    End Sub
    ''' <summary>
    ''' A saved size under 200 pixels on either side counts as not yet saved, so the form is
    ''' maximised instead. For example 0×0 on a first run maximises, while 800×600 restores both
    ''' size and position.
    ''' </summary>
    Public Sub getmy(ByVal m As Form)
        Dim s = my.sMy.winsize
        If s.Width < 200 Or my.sMy.winsize.Height < 200 Then
            m.WindowState = FormWindowState.Maximized
        Else
            m.Size = my.sMy.winsize
            m.Location = my.sMy.winloc
        End If
    End Sub
    ''' <summary>
    ''' For an existing file the prefix is put on the name in the same folder, so "C:\a\b.txt" with
    ''' "old_" gives "C:\a\old_b.txt". Otherwise a new name is made in the temp folder from the
    ''' prefix, a fresh GUID and the extension e.
    ''' </summary>
    Public Function addprefix(ByVal s As String, ByVal s1 As String, ByVal e As String) As String
        If IO.File.Exists(s) Then
            Return pcmb(IO.Path.GetDirectoryName(s), s1 & IO.Path.GetFileName(s))
        Else
            Return pcmb(IO.Path.GetTempPath(), s1 & Guid.NewGuid.ToString & e)
        End If
    End Function
    Public Function pcmb(ByVal s As String, ByVal s1 As String) As String
        Return IO.Path.Combine(s, s1)
    End Function
    Public Function pcmb2(ByVal s As String, ByVal s1 As String, ByVal s2 As String) As String
        Return IO.Path.Combine(IO.Path.Combine(s, s1), s2)
    End Function
    Public Function joind(ByVal l As IEnumerable(Of String), ByVal sep As String) As String
        Return String.Join(sep, l)
    End Function
    ''' <summary>
    ''' Mode 2 keeps the current tab; other modes return to the first tab.
    ''' </summary>
    Public Sub firstView()
        If extd.mode <> 2 Then switchTo(0)
    End Sub

    ''' <summary>
    ''' If autoL does not parse, the value is traced and the auto-scale delay falls back to 1.
    ''' </summary>
    Public Sub doSettings()
        Try
            extd.autoscaledelay = vali(my.sMy.autoL)
        Catch
            Tracer(my.sMy.autoL, 1)
            extd.autoscaledelay = 1
        End Try
        startupopt.fn = my.sMy.spinFname
    End Sub

    ''' <summary>
    ''' Only writes when the main form is the m1 window. An empty message is shown as a fixed text,
    ''' so the bar is never left blank.
    ''' </summary>
    Public Sub updatestatbar(ByVal s As String)
        If mfvp Is mf AndAlso mfvp IsNot Nothing Then
            With mfvp
                If s = String.Empty Then s = "Nothing to report"
                .statusbar.Text = s
                .tabcontrol1.Refresh()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Resets the program in order: control list, widget library (mode 0 only), settings, current
    ''' configuration, and the current view's background. Only then is the first tab selected and
    ''' the device disconnected. In modes 0 and 1 the view tabs and plugin menu are rebuilt. Any
    ''' exception is traced, and the rest of the steps are skipped.
    ''' </summary>
    Public Sub restartclean()
        Tracer("restartclean", 0)
        Try
            extd.ctrll.Clear()
            Tracer("restartclean control list cleared", 0)
            If extd.mode = 0 Then vlib.initlib()
            Tracer("restartclean- widget lib made", 0)
            doSettings()
            extd.cfgcurrent = Nothing
            d.cfg.clear(Nothing)
            mf.Visible = True
            If gr IsNot Nothing Then gr.Dispose() : gr = Nothing
            If gtabs IsNot Nothing AndAlso gtabs.SelectedIndex > -1 Then
                firstView()
            End If
            Tracer("done restartclean-first view", 0)
            extd.disconnectProp()
            If extd.mode < 2 Then
                findViews()
                Plugins.addmenu()
                Tracer("8", 0)
                updatestatbar("Watch ")
            End If
        Catch e As Exception
            Tracer("restartclean: caught exception:" & e.Message, 1)
        End Try
        Tracer("restartclean: exit", 0)
    End Sub
    ''' <summary>
    ''' Marshals the flag change onto the thread that owns gr. Nothing happens when no view is
    ''' shown.
    ''' </summary>
    Public Sub dobigr()
        If gr IsNot Nothing Then gr.Invoke(New doUIThread(AddressOf setBigR), 0)
    End Sub
    Public Sub setBigR(ByVal x)
        extd.bigr = True
    End Sub

    ''' <summary>
    ''' Runs before the rest of the program and creates the extended data object that the other
    ''' routines use through extd. Under Unix the Mac case is detected by the presence of four
    ''' system folders together. Errors are only written to the console, so extd is returned even if
    ''' set-up stopped part way.
    ''' </summary>
    Public Function init() As ExtData
        Dim t As Type
        Try
            Console.WriteLine("init")
            vpwidget.globals.traceit = 1
            extd = New MExtData
            ' The Mono.Runtime type only exists when running under Mono, so a non-null result
            ' means Mono.
            t = Type.GetType("Mono.Runtime")
            extd.mono = Not (t Is Nothing)
            Select Case Environment.OSVersion.Platform
                Case PlatformID.Unix
                    extd.mac = _
                        IO.Directory.Exists("/usr/lib/mono") And _
                        IO.Directory.Exists("/Applications") And _
                        IO.Directory.Exists("/usr/bin") And _
                        IO.Directory.Exists("/bin")
            End Select
            Console.WriteLine("setting up extd")
            extd.autobot = New portd(firstport, firstport)
            extd.portlist = New portlC(my.sMy.portcfg)
            Console.WriteLine("setting extd.stream")
            stream = New StreamC()
            extd.picCache = New Dictionary(Of String, Image)
            ' The DDE server is only created and registered outside Mono.
            If Not extd.mono Then
                ddeserver = New ddeServerC(newname)
                ddeserver.Register()
            End If
            With extd.data
                .Item("vex") = 0
                .Item("bee") = 0
                .Item("burn") = 1
                .Item("power") = 1
            End With
            Trigger.extval = 0
        Catch ex As System.Exception
            System.Console.Out.WriteLine("Something went wrong: " + ex.Message)
        End Try
        Return extd
    End Function

    ''' <summary>
    ''' Sends the file at what to where with HTTP PUT and decodes the response body as ASCII.
    ''' </summary>
    Public Function uploadPut(ByVal what As String, ByVal where As String) As String
        Dim client As WebClient
        client = New WebClient
        Dim dataList() As Byte
        Dim encoding As ASCIIEncoding
        encoding = New ASCIIEncoding

        dataList = client.UploadFile(where, "PUT", what)

        Return encoding.GetString(dataList)
    End Function

    ''' <summary>
    ''' Builds a form-urlencoded body in which values are URL-encoded but keys are written as given.
    ''' For example, key "a" with value "x y" becomes "a=x+y", and pairs are joined with "&amp;".
    ''' The reply is decoded as ASCII. Network errors are not caught here.
    ''' </summary>
    Public Function upload(ByVal what As Dictionary(Of String, String), ByVal where As String) As String
        Dim client As WebClient
        client = New WebClient
        Dim dataList() As Byte
        client.Headers.Add("Content-Type", "application/x-www-form-urlencoded")

        Dim parameters = New StringBuilder()

        For Each Key As String In what.Keys
            If parameters.Length > 0 Then parameters.Append("&")
            parameters.Append(String.Format("{0}={1}", Key, HttpUtility.UrlEncode(what(Key))))

        Next

        Dim postData() As Byte = Encoding.ASCII.GetBytes(parameters.ToString())

        dataList = client.UploadData(where, "POST", postData)

        Dim pagehtml As String = Encoding.ASCII.GetString(dataList)

        Return pagehtml

    End Function

    ''' <summary>
    ''' The trace buffer is a ring of entries 0 to 100. When it has wrapped, the entries from
    ''' traceIdx up to 100 are the oldest and are written first, followed by 0 to traceIdx. The ring
    ''' is then emptied by resetting the index and wrap flag.
    ''' </summary>
    Public Function getTrace() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendFormat("Product v{0}: Email:{1}", My.Application.Info.Version, my.sMy.emailReg)

        If traceWrap Then
            For i As Integer = traceIdx To 100
                sb.AppendLine(traceStr(i))
            Next
        End If

        For i As Integer = 0 To traceIdx
            sb.AppendLine(traceStr(i))
        Next
        traceWrap = False
        traceIdx = 0
        Return sb.ToString()
    End Function


    Public Function getcolor(ByVal inc As System.Drawing.Color) As System.Drawing.Color
        ' Call Dialog. If the user didn't clicke OK, return the 
        ' incoming color unchanged.
        Using MyDialog As New ColorDialog
            MyDialog.Color = inc
            If MyDialog.ShowDialog() = DialogResult.OK Then
                Return MyDialog.Color
            End If
        End Using
        Return inc
    End Function
    ''' <summary>
    ''' The quality parameter is the JPEG quality given to the encoder, usually 0 to 100.
    ''' </summary>
    Public Sub SaveJPG(ByVal image As Image, ByVal szFileName As String, ByVal lCompression As Long)
        ' Save Image to File using specified compression
        Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
        myEncoderParameters.Param(0) = New _
            System.Drawing.Imaging.EncoderParameter(
            System.Drawing.Imaging.Encoder.Quality, lCompression)
        Dim myImageCodecInfo = getEncoderInfo("image/jpeg")
        image.Save(szFileName, myImageCodecInfo, myEncoderParameters)
    End Sub
    ''' <summary>
    ''' inmsg stays True while the dialog is open so that other code can tell a modal message is
    ''' showing.
    ''' </summary>
    Public Function getfont(ByVal inf As System.Drawing.Font) As System.Drawing.Font
        ' Call Dialog. If the user didn't clicke OK, return the 
        ' incoming font unchanged.
        inmsg = True
        Using MyDialog As New FontDialog
            MyDialog.Font = inf
            Dim dr As DialogResult = MyDialog.ShowDialog(mf)
            inmsg = False
            If dr = DialogResult.OK Then
                Return MyDialog.Font
            End If
            Return inf
        End Using
    End Function

    ''' <summary>
    ''' An existing folder gives that folder and an empty file name. Otherwise the input is split at
    ''' its last directory separator, so on Windows "C:\v\a.xvp" gives "C:\v" and "a.xvp". Input
    ''' without a separator keeps its whole text as the file name, with the views folder as the
    ''' folder. Nothing is treated as an empty string.
    ''' </summary>
    Public Sub setdirfile(ByRef dir As String, ByRef file As String, ByVal inp As String)
        If inp Is Nothing Then inp = String.Empty
        If IO.Directory.Exists(inp) Then dir = inp : file = String.Empty : Exit Sub
        Dim i = inp.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
        If i > -1 Then
            dir = inp.Substring(0, i)
            file = inp.Substring(i + 1)
        Else
            dir = extd.visdir
            file = inp
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string unless the chosen file exists. A found file's folder becomes the
    ''' starting folder for the next dialog.
    ''' </summary>
    Public Function getFile(ByVal f As String, Optional ByVal shorten As Boolean = True) As String
        Dim res = getFile(extd.dir, String.Empty, f, shorten)
        If Not IO.File.Exists(res) Then Return String.Empty
        extd.dir = IO.Path.GetDirectoryName(res)
        Return res
    End Function

    ''' <summary>
    ''' The hfile dialog is shown through showdialog2, and this thread then pumps window messages
    ''' until it reports done. Its fname is read before the dialog is disposed.
    ''' </summary>
    Public Function getFile(ByVal bd As String, ByVal inp As String, ByVal f As String, Optional ByVal shorten As Boolean = True) As String
        Using d As New hfile
            setdirfile(d.mdir, d.filename, extd.makeFileLong(bd, inp))
            d.filter = f
            extd.mainform.showdialog2(d)
            d.loaded = True
            While Not d.done
                Application.DoEvents()
            End While
            Return d.fname
        End Using
    End Function

    ''' <summary>
    ''' An empty result means the user chose nothing. Otherwise the chosen folder is remembered in
    ''' extd.dir.
    ''' </summary>
    Public Function savefile(ByVal ofn As String, ByVal f As String, Optional ByVal shorten As Boolean = True) As String
        Dim res = savefile(extd.dir, ofn, f, shorten)
        If res = String.Empty Then Return String.Empty
        extd.dir = IO.Path.GetDirectoryName(res)
        Return res
    End Function

    ''' <summary>
    ''' Same dialog loop as getFile, but titled for saving and loaded before it is shown.
    ''' </summary>
    Public Function savefile(ByVal bd As String, ByVal inp As String, ByVal f As String, Optional ByVal shorten As Boolean = True) As String
        inmsg = True
        Using d As New hfile
            setdirfile(d.mdir, d.filename, extd.makeFileLong(bd, inp))
            d.filter = f
            d.Text = "Save file"
            d.load()
            extd.mainform.showdialog2(d)
            d.loaded = True
            While Not d.done
                Application.DoEvents()
            End While
            Return d.fname
        End Using
    End Function

    Public Function gettypew(ByVal inc As String) As String
        ' Call Dialog. If the user didn't clicke OK, return the 
        ' incoming type unchanged.
        inmsg = True
        Using MyDlg As New WidgetDialog
            MyDlg.type = inc
            Dim dr As DialogResult = MyDlg.ShowDialog(mf)
            inmsg = False
            If dr = DialogResult.OK Then
                Return MyDlg.type
            End If
        End Using
        Return inc
    End Function

    ''' <summary>
    ''' Each tab's Tag is lowercased before comparing, so m must be given in lower case. When no tab
    ''' matches, 0 (the first tab) is returned.
    ''' </summary>
    Public Function findtab(ByVal m As String) As Integer
        Dim idx As Integer
        For Each page As TabPage In gtabs.TabPages
            If CStr(page.Tag).ToLower = m Then Return idx
            idx += 1
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Passes x to every registered doer, with no second argument.
    ''' </summary>
    Public Sub sendactivate(ByVal x)
        For Each m As ExtData.doer In extd.obj.Values
            m.dothis(x, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' xo is untyped and converted to Integer under Option Strict Off.
    ''' </summary>
    Public Sub switchTo(ByVal xo)
        Dim x As Integer
        x = xo
        Tracer("switch to:" & CStr(x), 0)
        gtabs.SelectTab(x)
    End Sub

    ''' <summary>
    ''' Does nothing unless extd.allow(0) permits it. Every tab except the first is removed, and
    ''' doDlls then ensures the all-views tab and loads plugins. One tab is added per .xvp view
    ''' file, plus one per .vpv file under Mono. addTab reuses any remaining tab with the same name.
    ''' </summary>
    Public Sub findViews()
        Dim dd As New IO.DirectoryInfo(extd.visdir)
        Dim ddf() As IO.FileInfo, d As IO.FileInfo

        If Not extd.allow(0) Then Exit Sub
        Tracer("find Views:" & CStr(gtabs.TabCount), 0)
        For i As Integer = gtabs.TabCount - 1 To 1 Step -1
            gtabs.TabPages.RemoveAt(i)
        Next

        doDlls()
        Try
            vList = New List(Of String)
            vFList = New List(Of String)
            If extd.mono Then
                ddf = dd.GetFiles("*.vpv")
                For Each d In ddf
                    addTab(d.FullName)
                    Tracer(d.Name, 0)
                Next
            End If
            ddf = dd.GetFiles("*.xvp")
            For Each d In ddf
                addTab(d.FullName)
                Tracer(d.Name, 0)
            Next
        Catch ex As System.Exception
            extd.errmsg(ex, "Error in folder rebuild for tabs", String.Empty)
        End Try
        Tracer("Views done", 0)
    End Sub

    ''' <summary>
    ''' Asks the drawing code to stop, then waits up to eleven rounds of 10 ms, pumping events each
    ''' round, for it to finish. It returns early once drawing has stopped.
    ''' </summary>
    Public Sub setDrawFalse()
        extd.draw = False
        For i As Integer = 0 To 10
            If extd.drawing = False Then Exit Sub
            Thread.Sleep(10)
            extd.doevent()
        Next
    End Sub

    ''' <summary>
    ''' Drawing must stop before the widgets are written to the configuration and deleted. Without
    ''' that, a paint could reach controls that are already gone.
    ''' </summary>
    Public Sub leaveview()
        Tracer("leave view", 0)
        extd.ctrll.Clear()
        extd.curctrl = Nothing
        setDrawFalse()
        extd.bigr = True
        Try
            If widgets IsNot Nothing Then
                ' ignorecfg skips the save for this one leave only; it is cleared straight after.
                If Not extd.ignorecfg Then widgets._tocfg(String.Empty)
                extd.ignorecfg = False
                widgets._del()
            End If
            If gr IsNot Nothing Then
                CType(gr, WidgetBgnd).tttimer.Stop()
                gr.Dispose()
                gr = Nothing
            End If
        Catch ex As System.Exception
            extd.errmsg(ex, "Error while moving from display", String.Empty)
        End Try
        Tracer("after leave view", 0)
    End Sub

    ''' <summary>
    ''' The all-views tab needs no background, so drawing is simply turned back on. For other views
    ''' a new background replaces the page's controls and is initialised from the file. It then
    ''' loads its widgets from the configuration, updates the library view, resumes drawing and
    ''' focuses the widgets. A failure in either stage is reported and returns False.
    ''' </summary>
    Public Function newview(ByVal par As Control, ByVal type As String, ByVal fname As String) As Boolean
        Tracer("new View:" & type, 0)
        If type = allviews Then
            extd.draw = True
            Return True
        Else
            Try
                'make new user control with specified dimensions
                gr = New WidgetBgnd
                par.Controls.Clear()
                gr.Parent = par
                ' The page's size is the screen's until the page is resized (TabPage_Resize).
                extd.scrr = New Rectangle(Point.Empty, par.Size)
                WidgetBgnd.init(fname)
            Catch ex As Exception
                extd.errmsg(ex, "Error while moving to view", String.Empty)
                Return False
            End Try
            Try
                WidgetBgnd.fromcfg()

                vlib.updateView()
                extd.draw = True
                Tracer("newview pre dofocus", 0)
                WidgetBgnd.dofocus(widgets)
            Catch ex As Exception
                extd.errmsg(ex, "Error while drawing", String.Empty)
                Return False
            End Try
            Tracer("newview: exit", 0)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Only acts once extd exists and a view background is shown. It resizes that background to the
    ''' selected tab.
    ''' </summary>
    Public Sub TabPage_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        If extd Is Nothing OrElse gr Is Nothing Then Exit Sub
        Try
            WidgetBgnd.resizeP((gtabs.SelectedTab.Size), True)
        Catch ex As Exception
            extd.errmsg(ex, "Error while resizing", String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' The tab name is the file name without its extension and without its first character, so
    ''' "vmain.xvp" gives the tab "main", and a name of "debug" is skipped. A tab whose Tag already
    ''' matches is emptied and reused. Otherwise a new page is added, with the full path in Name and
    ''' the resize handler attached.
    ''' </summary>
    Public Sub addTab(ByVal f As String)

        Try
            With gtabs
                Dim n As String
                Dim page As TabPage = Nothing

                n = IO.Path.GetFileNameWithoutExtension(f)
                n = n.Substring(1)
                If n = "debug" Then Exit Sub
                For k = 0 To .TabCount - 1
                    If .TabPages(k).Tag.ToString = n Then
                        page = .TabPages(k)
                        page.Controls.Clear()
                        Tracer("foundtab:" & n, 0)
                    End If
                Next
                If page Is Nothing Then
                    Dim tp As New ExtData.TPage
                    gtabs.Controls.Add(tp)
                    page = tp
                    page.Tag = n
                    page.Text = n
                    page.Name = f
                    AddHandler page.Resize, AddressOf TabPage_Resize
                    page.ToolTipText = n
                End If

            End With
        Catch ex As System.Exception
            extd.errTrace(ex)
        End Try
    End Sub
    ''' <summary>
    ''' When some types fail to load, the exception's partial list is returned instead. It can hold
    ''' Nothing entries, which callers must skip.
    ''' </summary>
    Public Function GetTypesHack(ByVal objAssembly As System.Reflection.Assembly) As Type()
        Dim T() As Type = Nothing
        Try
            Return objAssembly.GetTypes()
        Catch ex As System.Reflection.ReflectionTypeLoadException
            T = ex.Types
        End Try
        Return T
    End Function
    Private aev As allW
    Public Sub doDlls()
        Tracer("doDlls", 0)
        Try
            ' The all-views tab, which shows one widget at a time, is added only in mode 0, and once:
            ' after a restart findViews has kept it as the first tab.
            If extd.mode = 0 AndAlso Not mfvp.tabcontrol1.TabPages.ContainsKey(allviews) Then
                Dim tp As New ExtData.TPage
                aev = New allW
                With aev
                    Dim vp As New ExtData.TPage
                    With vp
                        .Tag = allviews
                        .Text = String.Empty
                        .Name = allviews
                    End With
                    vp.Controls.Add(New TextBox)
                    tp.Controls.Add(aev)
                    aev.Dock = DockStyle.Fill
                    tp.Controls.Add(New TextBox)
                    Tracer("before all views", 0)
                    mfvp.tabcontrol1.TabPages.Add(tp)
                    Tracer("add allviews", 0)
                End With
                With tp
                    .Tag = allviews
                    .Text = allviews
                    .Name = allviews
                    AddHandler .Resize, AddressOf TabPage_Resize
                    .ToolTipText = "Show one widget at a time"
                End With
            End If
        Catch ex As System.Exception
            extd.errmsg(ex, "Error while setting up most views", String.Empty)
        End Try
        ' Plugins are DLLs in the plugin folder whose names start with "vp" or "ard". If the
        ' folder cannot be read, plugin loading is skipped.
        Dim pdir = New IO.DirectoryInfo(extd.plugindir)
        Dim fl As New List(Of IO.FileInfo)
        Try
            fl.AddRange(pdir.GetFiles("vp*.dll"))
            fl.AddRange(pdir.GetFiles("ard*.dll"))
        Catch
            Exit Sub
        End Try
        For Each fd In fl
            Tracer("doDll:" & fd.Name, 0)
            ' This DLL is skipped; every other match is loaded.
            If fd.Name.ToLower = "vplugin.dll" Then
            Else
                Try
                    ' Loading from a byte array leaves the DLL file unlocked on disk.
                    Dim bi As Byte() = IO.File.ReadAllBytes(fd.FullName)
                    Dim newd As System.Reflection.Assembly = System.Reflection.Assembly.Load(bi)
                    Dim ltypes() As Type = GetTypesHack(newd)
                    For j As Integer = 0 To ltypes.Length - 1
                        Try
                            stype = ltypes(j)
                            ' Relies on extd.basetype already being set by gettypes. Each subclass
                            ' is created once only to read its type key, and a plugin with the
                            ' same key as an earlier widget replaces that entry in widgetl.
                            If stype.IsSubclassOf(extd.basetype) Then
                                Tracer("subclass found" & stype.ToString(), 0)
                                Dim mtype As wc = Activator.CreateInstance(stype)
                                widgetl(mtype.type) = stype
                                Tracer(String.Format("added {0} from >{1}<", mtype.type, fd.Name), 0)
                            End If
                        Catch e As Exception
                            Tracer("Exception" & CStr(j) & e.Message, 0)
                        End Try
                    Next
                Catch ex As Exception
                    extd.errTrace(ex)
                End Try
            End If
        Next
        Tracer("doDlls end", 0)
    End Sub

    ''' <summary>
    ''' Scans this assembly, taking the partial type list if some types fail to load. The widget
    ''' base type is found by walking up the base classes of the scanned types until one named "wc"
    ''' appears. Every subclass of it is then created once and registered in widgetl under the key
    ''' it reports.
    ''' </summary>
    Public Sub gettypes()
        Tracer("gettypes", 0)

        Dim asm As System.Reflection.Assembly
        Dim ltypes() As Type
        Dim newtype As Type

        Try
            asm = System.Reflection.Assembly.GetExecutingAssembly()
        Catch ex As System.Exception
            extd.errmsg(ex, "Unable to get added type", String.Empty)
            Exit Sub
        End Try
        Try
            ltypes = asm.GetTypes()
        Catch ex As System.Reflection.ReflectionTypeLoadException
            Tracer("Got types exception", 0)
            ltypes = ex.Types
        End Try

        Dim wcl As wc = Nothing
        Try
            Dim i As graphV
            extd.basetype = Nothing
            For Each newtype In ltypes
                'some of these are null, so check or will throw exception
                If newtype Is Nothing Then Continue For
                Try
                    If extd.basetype Is Nothing Then
                        Dim crap As Type
                        crap = newtype.BaseType
                        ' Walks up the base chain of the current type. Reaching the top without
                        ' finding "wc" moves on to the next scanned type through Continue For.
                        Do
                            If crap Is Nothing Then Continue For
                            If crap.Name = "wc" Then extd.basetype = crap : Exit Do
                            crap = crap.BaseType()
                        Loop
                    End If
                    If newtype.IsSubclassOf(extd.basetype) Then
                        Dim crap = newtype.GetType

                        With newtype
                            Try
                                wcl = Activator.CreateInstance(newtype)
                                Dim tpem As String = newtype.Name.Substring(0, newtype.Name.Length - 1)
                                widgetl(wcl.type) = newtype
                            Catch exx As Exception
                                Tracer("<all>caught exception creating:" & newtype.Name & " " & exx.Message &
                                       If(exx.InnerException Is Nothing, exx.StackTrace, exx.InnerException.StackTrace), 0)
                            End Try
                        End With
                    End If

                    ' The "pg" key is mapped to graphV on every pass through the loop, so it is
                    ' set even if no widget subclass is found.
                    i = New graphV
                    widgetl("pg") = i.GetType

                Catch ex As Exception
                    Continue For
                End Try
            Next
        Catch ex As System.Exception
            extd.errmsg(ex, "Error while setting up widgets", String.Empty)
        End Try

        Tracer("gettypes end", 0)
    End Sub

    ''' <summary>
    ''' Draws each control of the selected tab into a bitmap 6 pixels larger than the tab, offset by
    ''' 3, then draws three nested outlines in the 3-pixel border. For a 100×50 tab the bitmap is
    ''' 106×56.
    ''' </summary>
    Public Function makepic() As Bitmap
        Dim mtab As TabPage
        Dim w, h As Integer
        Dim p As Control
        mtab = gtabs.SelectedTab()
        With mtab.ClientSize()
            w = .Width
            h = .Height
        End With
        makepic = New Bitmap(w + 6, h + 6)
        Dim gxx = Graphics.FromImage(makepic)
        For Each p In mtab.Controls
            Dim r As New Rectangle(p.Left + 3, p.Top + 3, p.Width, p.Height)
            p.DrawToBitmap(makepic, r)
        Next
        gxx.DrawRectangle(Pens.WhiteSmoke, 0, 0, w + 5, h + 5)
        gxx.DrawRectangle(Pens.LightGray, 1, 1, w + 3, h + 3)
        gxx.DrawRectangle(Pens.Black, 2, 2, w + 1, h + 1)
    End Function
    ''' <summary>
    ''' extd.weburl is a format string whose placeholder receives p; an empty p gives the general
    ''' help address.
    ''' </summary>
    Public Sub getURL(ByVal p As String)
        extd.openDos(String.Format(extd.weburl, p))
    End Sub
    ''' <summary>
    ''' F1 on the form opens the online help.
    ''' </summary>
    Public Sub SetupHelp(ByVal f As Form)
        AddHandler f.HelpRequested, Sub(s, e)
                                        getURL(String.Empty)
                                        e.Handled = True
                                    End Sub
    End Sub
    ''' <summary>
    ''' Returns the first installed encoder whose MIME type matches b.
    ''' </summary>
    Private Function getEncoderInfo(ByVal b As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim encoders() As System.Drawing.Imaging.ImageCodecInfo
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        Dim j As Integer
        For j = 0 To encoders.Length
            If encoders(j).MimeType = b Then _
                Return encoders(j)
        Next j
        Return Nothing
    End Function
    ''' <summary>
    ''' The display base of channel di selects the text form. Base 2 gives "%" with grouped binary
    ''' digits, so 10 becomes "%1010". Base 16 gives "$" with grouped upper-case hex, so 300 becomes
    ''' "$12C". -2 and 10 give plain decimal, -1 gives an empty string, and any other base gives
    ''' "?".
    ''' </summary>
    Public Function prettyNum2(ByVal di As Integer, ByVal num As Integer) As String
        Dim ch = d.dat.ch(di)
        Try
            Select Case ch.base
                Case 2
                    Return _bin & spacer(Convert.ToString(num, 2))
                Case -2, 10
                    Return num.ToString("d")
                Case -3
                    Return num.ToString("+d|#")
                Case 16
                    Return _hex & spacer(Convert.ToString(num, 16).ToUpper)
                Case -1
                    Return String.Empty
                Case Else
                    Return _unk
            End Select
        Catch ex As Exception
            Try
                ' Used only when formatting throws. Convert.ToString accepts only bases 2, 8, 10
                ' and 16, so other bases end with an empty string.
                Return Convert.ToString(num, ch.base)
            Catch
            End Try
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Splits digits into groups of four from the right, putting the separator from
    ''' My.sTxtC.theComma between them. Strings shorter than five characters come back unchanged.
    ''' For "101101", length 6 gives a remainder of 2, so "10" comes first and then "1101". For
    ''' "10110011", the remainder is 0, so the first group is a full four digits.
    ''' </summary>
    Public Function spacer(ByVal s As String) As String
        Dim num As Integer
        Dim spr As New StringBuilder(String.Empty)
        Dim [rem] As Integer, l As Integer = s.Length
        If l < 5 Then Return s
        [rem] = (l Mod 4) : l = l \ 4
        If [rem] > 0 Then
            spr.Append(s.Substring(0, [rem]))
            l = l + 1
        Else
            spr.Append(s.Substring(0, 4))
            [rem] = 4
        End If
        For num = 0 To l - 2
            spr.Append(My.sTxtC.theComma)
            spr.Append(s.Substring([rem] + (num * 4), 4))
        Next num
        Return spr.ToString
    End Function
    ''' <summary>
    ''' The text is lowercased, so "2K" and "2k" both multiply the parsed value by 1000. The suffix
    ''' "m" always means a million here, never milli, and "g" means a billion.
    ''' </summary>
    Public Function getSciVal(ByVal s As String) As Double
        Dim e As Integer
        s = s.Trim.ToLower
        getSciVal = vpwidget.globals.val(s)
        e = s.Length - 1
        Select Case s(e)
            Case "k" : getSciVal *= 1000
            Case "m" : getSciVal *= 1000000
            Case "g" : getSciVal *= 1000000000
        End Select
    End Function
    ''' <summary>
    ''' Each path or shell character and each space becomes an underscore, so "a b:c" gives "a_b_c".
    ''' Nothing or an empty string gives "unknown".
    ''' </summary>
    Public Function GetSafeFileName(ByVal Filename As String) As String
        If Filename Is Nothing OrElse Filename = String.Empty Then Return _unknown
        Dim ks As Char = "_"
        Filename = Filename.Replace(":", ks)
        Filename = Filename.Replace("*", ks)
        Filename = Filename.Replace("?", ks)
        Filename = Filename.Replace("\", ks)
        Filename = Filename.Replace("/", ks)
        Filename = Filename.Replace("<", ks)
        Filename = Filename.Replace(">", ks)
        Filename = Filename.Replace("|", ks)
        Filename = Filename.Replace(" ", ks)
        Return Filename
    End Function
End Module
