Imports System.Globalization

''' <summary>
''' The shared state of the program (extd, the current device d), the trace ring and the small
''' text and number helpers used everywhere. A Module, so its members are reached unqualified
''' through Imports vpwidget.
''' </summary>
Partial Public Module globals
    ''' <summary>The single application state object (vplib's MExtData, set by Globals.init).</summary>
    Public extd As ExtData
    ''' <summary>The current device handler, replaced by extd.switchdevice.</summary>
    Public d As compilerC

    Public traceit As Integer
    ''' <summary>Ring of the last 101 trace lines (0 to 100); traceIdx is the next slot.</summary>
    Public traceStr(100) As String
    Public traceIdx As Integer
    Public traceWrap As Boolean

    Public vbCrLF As String = ControlChars.CrLf
    Public vbCr As Char = ControlChars.Cr
    Public vblf As Char = ControlChars.Lf
    Public vbtab As Char = ControlChars.Tab

    ''' <summary>Margin added to a widget's rectangle for the control it hosts.</summary>
    Public clicksz As New Size(1, 1)
    ''' <summary>Channel colours; the last one is the spare (no brush is made for it).</summary>
    Public mcolors() As Color = {Color.Yellow, Color.Lime, Color.Cyan, Color.Magenta, Color.Orange,
        Color.DodgerBlue, Color.Red, Color.White, Color.Gold, Color.SpringGreen, Color.Violet,
        Color.Coral, Color.LightSkyBlue, Color.Khaki, Color.Pink, Color.Chartreuse, Color.Tomato,
        Color.Aquamarine, Color.Plum, Color.Wheat, Color.LightGray, Color.Gray}
    ''' <summary>Widget type key -> class of every wc subclass found (filled by vplib).</summary>
    Public widgetl As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Coupling of a channel (extch.acdcMode): DC, AC, or both (the AC helper channel hidden).</summary>
    Public Enum acdcMode
        dc = 0
        ac = 1
        acdc = 2
    End Enum

    Public Const cDsoV As String = "dso"
    Public Const cDsoC As String = "graphs"
    Public Const cDsoG As String = "oscilloscope"

    ''' <summary>
    ''' Lenient text to Integer: leading number only, Nothing and text give 0, never throws.
    ''' "12abc" gives 12, "$1F" gives 31, "3.7" gives 4.
    ''' </summary>
    Public Function vali(ByVal s As String) As Integer
        Dim v As Double = val(s)
        If v > Integer.MaxValue Then Return Integer.MaxValue
        If v < Integer.MinValue Then Return Integer.MinValue
        Return CInt(v)
    End Function

    ''' <summary>
    ''' Integer of an attribute/property text: a missing (empty) attribute gives 0, "true" 1,
    ''' otherwise as vali.
    ''' </summary>
    Public Function pvali(ByVal s As String) As Integer
        If s Is Nothing Then Return 0
        s = s.Trim
        If String.Equals(s, "true", StringComparison.OrdinalIgnoreCase) Then Return 1
        If String.Equals(s, "false", StringComparison.OrdinalIgnoreCase) Then Return 0
        Return vali(s)
    End Function

    ''' <summary>
    ''' Lenient text to Double, culture invariant: the longest leading number is used ("1.5V" is
    ''' 1.5, "" is 0); a "$" prefix reads hex and "%" binary, as the cfg files write them.
    ''' </summary>
    Public Function val(ByVal s As String) As Double
        If s Is Nothing Then Return 0
        s = s.Trim
        If s = "" Then Return 0
        If s(0) = "$"c OrElse s(0) = "%"c Then
            Dim b As Integer = If(s(0) = "$"c, 16, 2)
            Dim n As Long = 0, i As Integer = 1
            While i < s.Length AndAlso Uri.IsHexDigit(s(i)) AndAlso Convert.ToInt32(s(i).ToString, 16) < b
                n = n * b + Convert.ToInt32(s(i).ToString, 16)
                i += 1
            End While
            Return n
        End If
        Dim best As Double = 0
        Dim e As Integer = 0
        ' Grow the prefix while it still reads as a number; the last good reading wins.
        For e = 1 To s.Length
            Dim r As Double
            If Double.TryParse(s.Substring(0, e), NumberStyles.Float, CultureInfo.InvariantCulture, r) Then
                best = r
            ElseIf Not "+-.eE".Contains(s(e - 1)) Then
                Exit For
            End If
        Next
        Return best
    End Function

    ''' <summary>Split by a string separator (space by default); Nothing gives no parts, "" one empty part.</summary>
    Public Function split(ByVal s As String, Optional ByVal sep As String = " ") As String()
        If s Is Nothing Then Return New String() {}
        Return s.Split(New String() {sep}, StringSplitOptions.None)
    End Function

    ''' <summary>Join the strings with sep (inverse of split).</summary>
    Public Function joinc(ByVal l As IEnumerable(Of String), ByVal sep As String) As String
        If l Is Nothing Then Return ""
        Return String.Join(sep, l)
    End Function

    ''' <summary>
    ''' Write a trace line into the traceStr ring and the console; level 1 marks an error.
    ''' Lines are kept while traceit is on (vplib switches it on at start).
    ''' </summary>
    Public Sub Tracer(ByVal s As String, ByVal level As Integer)
        Dim line As String = String.Format("{0:HH:mm:ss.fff} {1}{2}", DateTime.Now, If(level > 0, "ERR ", ""), s)
        SyncLock traceStr
            traceStr(traceIdx) = line
            traceIdx += 1
            If traceIdx > 100 Then
                traceIdx = 0
                traceWrap = True
            End If
        End SyncLock
        If traceit > 0 OrElse level > 0 Then Console.Out.WriteLine(line)
    End Sub

    Public Sub trace(ByVal s As String)
        Tracer(s, 0)
    End Sub

    ''' <summary>Clamp v into lo..hi.</summary>
    Public Function inrange(ByVal v As Integer, ByVal lo As Integer, ByVal hi As Integer) As Integer
        If v < lo Then Return lo
        If v > hi Then Return hi
        Return v
    End Function

    Public Function inrange(ByVal v As Double, ByVal lo As Double, ByVal hi As Double) As Double
        If v < lo Then Return lo
        If v > hi Then Return hi
        Return v
    End Function

    Public Function chr(ByVal c As Integer) As Char
        Return Convert.ToChar(c And &HFF)
    End Function

    Public Function chrw(ByVal c As Integer) As Char
        Return Convert.ToChar(c And &HFFFF)
    End Function

    ''' <summary>Font as "name,size,style" (size invariant, style as the FontStyle number).</summary>
    Public Function font2str(ByVal f As Font) As String
        If f Is Nothing Then Return ""
        Return String.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", f.FontFamily.Name, f.SizeInPoints, CInt(f.Style))
    End Function

    ''' <summary>Inverse of font2str; missing parts default to size 8, regular; "" gives the default font.</summary>
    Public Function str2font(ByVal s As String) As Font
        If s Is Nothing OrElse s.Trim = "" Then Return SystemFonts.DefaultFont
        Dim p() As String = s.Split(","c)
        Dim size As Single = 8
        Dim st As FontStyle = FontStyle.Regular
        If p.Length > 1 Then
            Dim sz As Single
            If Single.TryParse(p(1).Trim, NumberStyles.Float, CultureInfo.InvariantCulture, sz) AndAlso sz > 0 Then size = sz
        End If
        If p.Length > 2 Then st = CType(vali(p(2)), FontStyle)
        Try
            Return New Font(p(0).Trim, size, st)
        Catch ex As ArgumentException
            Return New Font(SystemFonts.DefaultFont.FontFamily, size, st)
        End Try
    End Function

    ''' <summary>Colour text as the cfg and widget XML write it: a known name or #AARRGGBB.</summary>
    Public Class conv
        Public Shared Function color2str(ByVal c As Color) As String
            If c.IsNamedColor Then Return c.Name
            Return String.Format("#{0:X8}", c.ToArgb)
        End Function

        Public Shared Function str2color(ByVal s As String) As Color
            If s Is Nothing OrElse s.Trim = "" Then Return Color.Empty
            s = s.Trim
            If s.StartsWith("#") Then
                Dim h As String = s.Substring(1)
                Dim v As Integer = Convert.ToInt32(h, 16)
                If h.Length <= 6 Then v = v Or &HFF000000
                Return Color.FromArgb(v)
            End If
            Return Color.FromName(s)
        End Function
    End Class

    ''' <summary>Exception of the program; link is the help page fragment errmsg shows.</summary>
    Public Class vpex
        Inherits Exception
        Public link As String = ""

        Public Sub New(ByVal m As String)
            MyBase.New(m)
        End Sub

        Public Sub New(ByVal m As String, ByVal link As String)
            MyBase.New(m)
            Me.link = link
        End Sub

        Public Sub New(ByVal m As String, ByVal inner As Exception, ByVal link As String)
            MyBase.New(m, inner)
            Me.link = link
        End Sub
    End Class

    ''' <summary>Configuration file error; errmsg then stops testing the cfg.</summary>
    Public Class vpcfgex
        Inherits vpex
        Public Sub New(ByVal m As String)
            MyBase.New(m)
        End Sub
    End Class

    ''' <summary>XML syntax error at line/pos.</summary>
    Public Class xmlEx
        Inherits vpex
        Public line As Integer
        Public pos As Integer

        Public Sub New(ByVal m As String, ByVal line As Integer, ByVal pos As Integer, ByVal inner As Exception)
            MyBase.New(m, inner, "")
            Me.line = line
            Me.pos = pos
        End Sub
    End Class

    ''' <summary>Error inside a widget; errmsg prints the widget and its cfg entry.</summary>
    Public Class wdgtex
        Inherits vpex
        Public wdgt As wc

        Public Sub New(ByVal m As String, ByVal w As wc, ByVal inner As Exception)
            MyBase.New(m, inner, "")
            wdgt = w
        End Sub
    End Class

    ''' <summary>Device or program error (compile error, no device found).</summary>
    Public Class pexception
        Inherits vpex
        Public Sub New(ByVal m As String)
            MyBase.New(m)
        End Sub
    End Class
End Module
