Imports System.IO
Imports System.Threading

''' <summary>
''' The application state and services: one object (globals.extd), made by vplib as MExtData,
''' which creates the device handlers and links and so supplies the MustOverride members.
''' </summary>
Public MustInherit Class ExtData

#Region "Constants used by the implementation"
    ''' <summary>Prefix of a file name kept relative to a base folder (makeFileLong).</summary>
    Protected Const cS As Char = "~"c
    ''' <summary>Separator of the recent-files list (m1 lists its entries split on it).</summary>
    Protected Const ct As String = "||"
    Protected Const DoCS As String = "docs"
    Protected Const NewLib As String = "lib"
    Protected Const pluginS As String = "plugins"
    Protected Const cfgS As String = "cfg"
    Protected Const cache As String = "cache"
    Protected Const doprop As String = "Parallax"
    Protected Const ffroms As String = "firmware"
    Protected Const tagDevs As String = "devices"
    Protected Const conf As String = "?type=conf&content="
    Protected Const msgErr As String = "Error"
    ''' <summary>Text for a value sciString cannot show (NaN, tiny), and for a huge one.</summary>
    Protected Const gU As String = "---"
    Protected Const inf As String = "inf"
    ''' <summary>unsci reads a decimal comma as a point and drops the unit letter "s" of times.</summary>
    Protected Const del2 As String = ","
    Protected Const pe As String = "."
    Protected Const unit1 As String = "s"
    ''' <summary>SI prefixes for 10^-9 .. 10^12; index 3 (a space) is no prefix.</summary>
    Protected sciStr As String = "num kMGT"
#End Region

#Region "State"
    Public allgraphs As New List(Of graphV)
    Public allmem(32767) As Byte
    Public altchop As Boolean
    Public appdir As String = ""
    Public autobot As portd
    Public autoscaledelay As Integer
    ''' <summary>
    ''' Formats offered by the channel editor, in its list's order (index -> extch.base): decimal,
    ''' hex, binary, text (-1), signed (-3), float (-2).
    ''' </summary>
    Public basecnv() As Integer = {10, 16, 2, -1, -3, -2}
    Public basetype As Type
    Public bigr As Boolean
    Public cfgcurrent() As String = {}
    Public cfgdir As String = ""
    Public clipped As Integer
    Public compileInfo As String = ""
    Public ctrll As New List(Of wc)
    Public curctrl As wc
    Public curmode As Integer
    Public curpos As Point
    Public curxml As String = ""
    Public data As New Dictionary(Of String, Object)
    Public datadir As String = ""
    Public dbptr As Integer
    Public devices As New Dictionary(Of String, compilerC)
    Public dir As String = ""
    Public docsdir As String = ""
    Public draw As Boolean = True
    Public drawing As Boolean
    Public editing As Boolean
    ''' <summary>The channel editor widget (vplib's editorV).</summary>
    Public editor As wc
    Public endms As Long
    Public firsttime As Boolean = True
    Public framects As Integer
    Public framegraph As graphV
    Public frametrigger As trigC
    Public frametriggered As Boolean
    Public freshinstall As Boolean
    Public fzdata(255) As Integer
    Public fzlen As Integer
    Public fzptr As Integer
    Public gfxnull As Graphics = Graphics.FromImage(New Bitmap(1, 1))
    Public hasdac As Boolean
    Public hasDebug As Boolean
    Public here As Integer
    Public hovctrl As wc
    Public hovmode As Integer
    Public idem As Boolean
    Public ignorecfg As Boolean
    Public inactive As Boolean
    Public indrag As wc
    Public infile As Boolean
    Public lastview As String = ""
    Public ldir As New List(Of String)
    Public libdir As String = ""
    Public mac As Boolean = Environment.OSVersion.Platform = PlatformID.MacOSX
    Public mainform As mform
    Public mapthread As Thread
    Public mbrush() As Brush
    Public mode As Integer
    Public mode2 As Integer
    Public mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Public mspaint As Integer
    Public mtitle As String = ""
    Public newmem As Boolean
    Public numpaint As Integer
    ''' <summary>Plug-ins and workers by key; every value is an ExtData.doer.</summary>
    Public obj As New Dictionary(Of String, Object)
    Public parallaxDir As String = ""
    Public paused As Integer
    Public picCache As New Dictionary(Of String, Image)
    Public plugindir As String = ""
    Public portlist As portlC
    Public propclk As Integer
    Public qsdata(5784 \ 4) As Integer
    Public qslen As Integer
    Public qsptr As Integer
    Public reqwidget As New List(Of String)
    Public running As Boolean = True
    Public samplehz As Integer
    Public savealll As Integer
    Public scrpos As Point
    Public scrr As Rectangle
    Public showtrig As Boolean = True
    Public singleshot As Boolean
    Public spinObject As TreeNode
    Public spinrun As Boolean
    Public stack(19) As Byte
    Public starttime As Date = DateTime.Now
    Public startview As Integer
    Public stresult As Integer
    ''' <summary>Terminal receive ring of 5000 bytes; termIdx is the next write position.</summary>
    Public termIdx As Integer
    Public terminalIn(4999) As Byte
    Public terminalinput As New List(Of Byte)
    Public timeFrame As Double
    Public timeFrameTmp As Double
    Public timeSample As Double
    Public triggot As Integer
    Public trigstatus As Integer
    Public ts As Boolean
    ''' <summary>The video frame buffer.</summary>
    Public tv As extArray
    Public undoX As xmldocument2
    Public updatel As New List(Of wc)
    Public userdir As String = ""
    Public visdir As String = ""
    Public vpmode As Integer
    ''' <summary>Help address format; {0} is the query.</summary>
    Public weburl As String = "{0}"
#End Region

#Region "Implemented by the program (MExtData)"
    Public MustOverride Function GetShortPath(ByVal longPath As String) As String
    Public MustOverride Function getcom(ByVal d As compilerC) As ComlinkC
    Public MustOverride Sub finishcfg(ByVal md As compilerC)
    Public MustOverride Sub enddevices()
    Public MustOverride Sub switchdevice(ByVal f As String, Optional ByRef nick As String = Nothing)
    Public MustOverride Function ReadHub(ByVal addr As Integer, ByRef res As Integer) As Boolean
    Public MustOverride Sub showreg(ByVal s As String)
    Public MustOverride Function allow(ByVal b As Integer) As Boolean
    Public MustOverride Sub sendDefaults()
    Public MustOverride Sub sendStrToCh(ByVal c As extch, ByVal str As String)
    Public MustOverride Function send(ByVal cfg As Integer, ByVal val As Double, Optional ByVal flush As Boolean = True) As UInteger
    Public MustOverride Function send(ByVal cfg As Integer, ByVal val As Integer, Optional ByVal flush As Boolean = True) As UInteger
    Public MustOverride Function send(ByVal cfg As Integer, ByVal val As String, Optional ByVal flush As Boolean = True) As String
    Public MustOverride Function send(ByVal cfg As Integer, ByVal b() As Byte, ByVal len As Integer, ByVal terminate As Boolean, Optional ByVal flush As Boolean = True) As UInteger
    Public MustOverride Sub sendcmd(ByVal val As Byte, Optional ByVal flush As Boolean = True)
    Public MustOverride Sub sendterm(ByVal val As Byte, Optional ByVal flush As Boolean = True)
    Public MustOverride Function fromfloat(ByVal i As Integer) As Double
    Public MustOverride Function makeFileShort(ByVal bd As String, ByVal f As String) As String
    Public MustOverride Function makeFileLong(ByVal bd As String, ByVal inp As String) As String
    Public MustOverride Function str2val(ByVal s As String) As Double
    Public MustOverride Sub addUndo()
    Public MustOverride Sub updateFrame()
    Public MustOverride Sub doeeprom(ByVal s As String)
    Public MustOverride Sub reset()
    Public MustOverride Sub msg(ByVal str As String, Optional ByVal r As String = "Error")
    Public MustOverride Sub msgl(ByVal str As String, ByVal link As String, Optional ByVal r As String = "Error")
    Public MustOverride Sub viewtext(ByVal s As String, ByVal t As String)
    Public MustOverride Function errmsg(ByVal ex As Exception, ByVal exp As String, Optional ByVal l As String = "") As Boolean
    Public MustOverride Function callDos(ByVal setd As Dictionary(Of String, String), ByVal app As String, ByVal workingdir As String, ByVal arg As String, ByVal err As DataReceivedEventHandler) As Process
    Public MustOverride Sub firstview2()
    Public MustOverride Function connectProp(Optional ByVal wait As Boolean = False) As Boolean
    Public MustOverride Function pause() As Boolean
    Public MustOverride Function disconnectProp() As Boolean
    Public MustOverride Function fbyte(ByVal n As Integer) As Integer
    Public MustOverride Sub setfbyte(ByVal n As Integer, ByVal v As Integer)
    Public MustOverride Function initfirm(ByVal sdir As String, ByVal ext2 As String) As Boolean
    Public MustOverride Function getcfgtext(Optional ByVal fmt As String = "{0}:{1}{2}") As String
    Public MustOverride Sub addrecent(ByVal fn As String)
    Public MustOverride Function niceScale(ByVal r As Double, ByRef off As Integer) As Double
    Public MustOverride Function unsciU(ByVal v As String, ByVal ch As extch) As Double
    Public MustOverride Function unsci(ByVal v As String) As Double
    Public MustOverride Function getmy(ByVal s As String) As Object
    Public MustOverride Function sciString(ByVal v As Double, ByVal fmt As String, Optional ByVal n As Integer = 3) As String
    Public MustOverride Function getunit(ByVal v As Double) As Integer
#End Region

#Region "Services"
    ''' <summary>A cfg key from its parts: k("v", "begin#") is "v.begin#".</summary>
    Protected Function k(ByVal a As String, ByVal b As String) As String
        Return a & "." & b
    End Function

    ''' <summary>The number at the start of an SI text ("4.7k" gives 4.7), invariant culture.</summary>
    Protected Function pval(ByVal s As String) As Double
        Return globals.val(s)
    End Function

    ''' <summary>
    ''' Line (1-based) of the current layout file, for showing an XML error; len gets its length
    ''' so the caller can highlight it from start.
    ''' </summary>
    Protected Function getxmlfromline(ByVal line As Integer, ByVal start As Integer, ByRef len As Integer) As String
        len = 0
        Try
            Dim l() As String = File.ReadAllLines(curxml)
            If line < 1 OrElse line > l.Length Then Return ""
            len = l(line - 1).Length
            Return l(line - 1) & vbCrLF
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>Adds a Help menu item to f's menu that opens the help pages.</summary>
    Public Sub addparallaxhelp(ByVal f As Form)
        If f.MainMenuStrip Is Nothing Then Return
        Dim help As ToolStripMenuItem = Nothing
        For Each it As ToolStripItem In f.MainMenuStrip.Items
            If TypeOf it Is ToolStripMenuItem AndAlso it.Text.Replace("&", "").Equals("Help", StringComparison.OrdinalIgnoreCase) Then help = DirectCast(it, ToolStripMenuItem)
        Next
        If help Is Nothing Then
            help = New ToolStripMenuItem("&Help")
            f.MainMenuStrip.Items.Add(help)
        End If
        help.DropDownItems.Add("Online help", Nothing, Sub(s, e) openDos(String.Format(weburl, "")))
    End Sub

    ''' <summary>Gives the menu item and everything under it the font f.</summary>
    Public Sub domenui(ByVal m As ToolStripMenuItem, ByVal f As Font)
        If m Is Nothing Then Return
        m.Font = f
        For Each it As ToolStripItem In m.DropDownItems
            If TypeOf it Is ToolStripMenuItem Then domenui(DirectCast(it, ToolStripMenuItem), f) Else it.Font = f
        Next
    End Sub

    ''' <summary>Debug log line (trace ring and console).</summary>
    Public Sub dbg(ByVal s As String)
        Tracer(s, 0)
    End Sub

    ''' <summary>
    ''' Traces ex; True when it needs no dialog: a thread being stopped, or a disposed object
    ''' once the program is closing.
    ''' </summary>
    Public Function errTrace(ByVal ex As Exception) As Boolean
        If ex Is Nothing Then Return False
        Tracer(ex.GetType.Name & ": " & ex.Message, 1)
        If TypeOf ex Is ThreadAbortException Then Return True
        If TypeOf ex Is ObjectDisposedException AndAlso Not running Then Return True
        Return False
    End Function

    Public Sub doevent()
        Application.DoEvents()
    End Sub

    Public Function getdir(ByVal fn As String) As String
        Return Path.GetDirectoryName(fn)
    End Function

    ''' <summary>fn relative to basedir ("sub/a.c"); fn as is when it is on another root.</summary>
    Public Function getRelativePath(ByVal basedir As String, ByVal fn As String) As String
        Try
            Dim b As String = Path.GetFullPath(basedir)
            If Not b.EndsWith(Path.DirectorySeparatorChar.ToString) Then b &= Path.DirectorySeparatorChar
            Dim r As Uri = New Uri(b).MakeRelativeUri(New Uri(Path.GetFullPath(fn)))
            Return Uri.UnescapeDataString(r.ToString).Replace("/"c, Path.DirectorySeparatorChar)
        Catch ex As UriFormatException
            Return fn
        End Try
    End Function

    ''' <summary>Terminal text received since index i of the terminalIn ring; i moves to termIdx.</summary>
    Public Function getterminal(ByRef i As Integer) As String
        Dim sb As New System.Text.StringBuilder
        Dim e As Integer = termIdx
        While i <> e
            sb.Append(ChrW(terminalIn(i)))
            i = (i + 1) Mod terminalIn.Length
        End While
        Return sb.ToString
    End Function

    ''' <summary>The list as one cfg item "(a)(b)" (cfgC.unparens reads it back).</summary>
    Public Function list2str(ByVal l As List(Of String)) As String
        Dim sb As New System.Text.StringBuilder
        For Each s As String In l
            sb.Append("(" & s & ")")
        Next
        Return sb.ToString
    End Function

    Public Function makeUTempDir() As String
        Dim p As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(p)
        Return p
    End Function

    ''' <summary>Size of s in f, trailing spaces included.</summary>
    Public Function MeasureStringspace(ByVal s As String, ByVal f As Font) As SizeF
        Using sf As New StringFormat(StringFormat.GenericTypographic)
            sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Return gfxnull.MeasureString(s, f, New PointF(0, 0), sf)
        End Using
    End Function

    ''' <summary>Opens a document or address with the program the system has for it.</summary>
    Public Sub openDos(ByVal s As String)
        Try
            Process.Start(s)
        Catch ex As Exception
            errTrace(ex)
        End Try
    End Sub

    Public Sub saveimgtoclip(ByVal b As Bitmap)
        Clipboard.SetImage(b)
    End Sub

    Public Sub setclipboardtxt(ByVal s As String)
        Clipboard.SetText(s)
    End Sub

    ''' <summary>
    ''' Makes the device handling files with extension ext current: one already made, else a new
    ''' one of the kind switchdevice makes for ext (named by its kind), if one is known.
    ''' </summary>
    Public Sub setdevice(ByVal ext As String)
        If ext Is Nothing Then Return
        If d IsNot Nothing AndAlso String.Equals(d.ext, ext, StringComparison.OrdinalIgnoreCase) Then Return
        For Each dv As compilerC In devices.Values
            If String.Equals(dv.ext, ext, StringComparison.OrdinalIgnoreCase) Then
                switchdevice(dv.name, dv.nick)
                Return
            End If
        Next
        Dim k As String = If(ext = String.Empty, Nothing, devicekind(ext))
        If k IsNot Nothing Then switchdevice(k, k)
    End Sub

    ''' <summary>The kind of device switchdevice makes for files of type ext, or Nothing.</summary>
    Public Overridable Function devicekind(ByVal ext As String) As String
        Return Nothing
    End Function

    Public Function stripExtension(ByVal fn As String) As String
        Return Path.ChangeExtension(fn, Nothing)
    End Function

    ''' <summary>f shortened with "..." in its middle to fit width pixels in font.</summary>
    Public Function makeFileShort(ByVal f As String, ByVal width As Integer, ByVal font As Font) As String
        If f Is Nothing OrElse gfxnull.MeasureString(f, font).Width <= width Then Return f
        Dim cut As Integer = 1
        While cut < f.Length
            Dim h As Integer = (f.Length - cut) \ 2
            Dim s As String = f.Substring(0, h) & "..." & f.Substring(f.Length - (f.Length - cut - h))
            If gfxnull.MeasureString(s, font).Width <= width Then Return s
            cut += 1
        End While
        Return "..."
    End Function
#End Region

    ''' <summary>A tab page of the editor or of the views; Controls(0) is its content.</summary>
    Public Class TPage
        Inherits TabPage
    End Class

    ''' <summary>A plug-in or worker kept in extd.obj; dothis(x) is a numbered command.</summary>
    Public Interface doer
        Function dothis(ByVal x As Integer, Optional ByVal y As Object = Nothing) As Integer
    End Interface

    ''' <summary>
    ''' Activation notices sent to the doers (sendactivate), numbered apart from the commands
    ''' doers take (0 stop, 1 pause, 2 reset, 3 new cfg, up to 24 for the editor).
    ''' </summary>
    Public Enum does
        activate = 100
        actv
        deactive
        activatevp
        deactivatevp
        aftergoback
    End Enum

    ''' <summary>Firmware image description.</summary>
    Public Class firmwareData
    End Class

    ''' <summary>
    ''' A device array: its place in the device (propPtr), in the variable block (boffset, in
    ''' words) and its contents as 32-bit words (data); len counts bytes.
    ''' </summary>
    Public Class extArray
        Public data() As Integer = {}
        Public len As Integer
        Public propPtr As Integer
        Public type As Integer
        Public extra As Integer
        Public boffset As Integer
        Private myd As compilerC

        Public Sub New(ByVal d As compilerC)
            myd = d
        End Sub

        Public ReadOnly Property leni As Integer
            Get
                Return len \ 4
            End Get
        End Property

        ''' <summary>
        ''' Takes a section of the packet header: da the word offset in the variable block, o the
        ''' length in bytes, q the section type (0 video frame, 1 variables, 2 scope frame, 3 raw,
        ''' 4 file). Returns the bytes the section takes in each packet. A video section also
        ''' becomes extd.tv's contents.
        ''' </summary>
        Public Function init(ByVal da As Integer, ByVal o As Integer, ByVal q As Integer, ByVal initres As Integer) As Integer
            boffset = da
            len = Math.Max(o, 0)
            type = q
            ReDim data(Math.Max((len + 3) \ 4 - 1, 0))
            If q = 0 AndAlso len > 0 AndAlso globals.extd IsNot Nothing AndAlso globals.extd.tv IsNot Nothing AndAlso globals.extd.tv IsNot Me Then
                globals.extd.tv.len = len
                globals.extd.tv.data = data
            End If
            ' A scope frame section's length is the one the link's frame readers step by.
            If q = 2 AndAlso globals.extd IsNot Nothing Then globals.extd.qslen = len
            Return len + initres
        End Function

        ''' <summary>4-bit element i: nibble i And 7 of word i >> 3, low nibble first.</summary>
        Public Function get4bit(ByVal i As Integer) As Integer
            Return (data(i >> 3) >> ((i And 7) * 4)) And &HF
        End Function

        ''' <summary>Byte i of the words, little-endian.</summary>
        Public Function getbyte(ByVal i As Integer) As Integer
            Return (data(i >> 2) >> ((i And 3) * 8)) And &HFF
        End Function

        Public Function getb(ByVal i As Integer) As Integer
            Return getbyte(i)
        End Function
    End Class
End Class
