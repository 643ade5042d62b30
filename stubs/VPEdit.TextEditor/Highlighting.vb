' Stand-in for the syntax highlighting of the VPEdit.TextEditor control library (an outside
' library that cannot be had here). No syntax files are loaded: the languages the program edits
' (Spin, the C family, BASIC, Aseba) are built in and chosen by the file's extension.
Imports System.Text.RegularExpressions

Namespace Document

    Public Interface IHighlightingStrategy
        ReadOnly Property Name() As String
        ReadOnly Property Extensions() As String()
    End Interface

    ''' <summary>Colours comments, strings, keywords and numbers found by one regular expression.</summary>
    Public Class DefaultHighlightingStrategy
        Implements IHighlightingStrategy
        Private _name As String, _ext As String()
        Private rx As Regex

        Friend Sub New(ByVal name As String, ByVal extensions As String(), ByVal comments As String, ByVal strings As String, ByVal keywords As String, ByVal ignoreCase As Boolean)
            _name = name : _ext = extensions
            If comments Is Nothing Then Return
            Dim kw As String = "\b(?:" & String.Join("|", keywords.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)) & ")\b"
            rx = New Regex("(?<c>" & comments & ")|(?<s>" & strings & ")|(?<k>" & kw & ")|(?<n>\b(?:0x[0-9a-f]+|\d+)\b|[$%][0-9a-f_]+\b)",
                           RegexOptions.Multiline Or If(ignoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
        End Sub

        Public ReadOnly Property Name() As String Implements IHighlightingStrategy.Name
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property Extensions() As String() Implements IHighlightingStrategy.Extensions
            Get
                Return _ext
            End Get
        End Property

        ''' <summary>The coloured spans of text as (offset, length, colour), in text order.</summary>
        Friend Function GetSpans(ByVal text As String) As List(Of KeyValuePair(Of Point, Color))
            Dim l As New List(Of KeyValuePair(Of Point, Color))
            If rx Is Nothing Then Return l
            For Each m As Match In rx.Matches(text)
                Dim c As Color
                If m.Groups("c").Success Then
                    c = Color.Green
                ElseIf m.Groups("s").Success Then
                    c = Color.Brown
                ElseIf m.Groups("k").Success Then
                    c = Color.Blue
                Else
                    c = Color.DarkMagenta
                End If
                l.Add(New KeyValuePair(Of Point, Color)(New Point(m.Index, m.Length), c))
            Next
            Return l
        End Function
    End Class

    Public Class HighlightingStrategyFactory
        Private Shared all As DefaultHighlightingStrategy() = {
            New DefaultHighlightingStrategy("Spin", {".spin"}, "\{\{[\s\S]*?(?:\}\}|\z)|\{[\s\S]*?(?:\}|\z)|'.*$", """[^""\r\n]*""?",
                "con var obj pub pri dat repeat if ifnot elseif elseifnot else case other return abort quit next while until from to step " &
                "byte word long result cognew coginit cogstop cogid waitcnt waitpeq waitpne waitvid lockset lockclr locknew lockret " &
                "dira dirb outa outb ina inb cnt clkfreq clkmode xinfreq ctra ctrb frqa frqb phsa phsb strsize strcomp bytefill " &
                "wordfill longfill bytemove wordmove longmove lookup lookupz lookdown lookdownz true false posx negx pi org res fit " &
                "mov add sub cmp jmp call ret djnz and or xor not rdlong wrlong rdbyte wrbyte shl shr", True),
            New DefaultHighlightingStrategy("C", {".c", ".cpp", ".h", ".nxc", ".ino", ".pde", ".catalina"}, "//.*$|/\*[\s\S]*?(?:\*/|\z)|^\s*#\w+",
                """(?:\\.|[^""\\\r\n])*""?|'(?:\\.|[^'\\\r\n])*'?",
                "if else for while do switch case default break continue return goto int char long short unsigned signed float " &
                "double void bool struct union enum typedef static const volatile extern sizeof true false task sub inline safecall " &
                "byte string mutex repeat until asm", False),
            New DefaultHighlightingStrategy("BASIC", {".bas"}, "(?:'|;|\brem\b).*$", """[^""\r\n]*""?",
                "if then else elseif endif end goto gosub return for to step next do loop while until let high low toggle pause " &
                "symbol main select case endselect serout serin sertxd readadc readadc10 read write pulsout pulsin sound input " &
                "output setfreq wait and or not", True),
            New DefaultHighlightingStrategy("Aseba", {".aseba"}, "#.*$", """[^""\r\n]*""?",
                "var if then else elseif end when do while for in step onevent sub callsub call emit return and or not abs", False)}

        ''' <summary>The strategy for the file's extension, or the plain one for any other file.</summary>
        Public Shared Function CreateHighlightingStrategyForFile(ByVal fileName As String) As IHighlightingStrategy
            Dim ext As String = String.Empty
            Try
                ext = IO.Path.GetExtension(If(fileName, String.Empty)).ToLowerInvariant
            Catch
            End Try
            For Each h As DefaultHighlightingStrategy In all
                If Array.IndexOf(h.Extensions, ext) >= 0 Then Return h
            Next
            Return CreateHighlightingStrategy()
        End Function

        Friend Shared Function CreateHighlightingStrategy() As IHighlightingStrategy
            Return New DefaultHighlightingStrategy("Default", New String() {}, Nothing, Nothing, Nothing, False)
        End Function
    End Class

End Namespace
