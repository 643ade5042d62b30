Imports System.Windows.Forms

''' <summary>
''' Widget value getter: returns the value (or, by md, the label) shown for the variable varp.
''' </summary>
Public Delegate Function doGet(ByVal varp As Integer, ByVal md As Integer) As Object
''' <summary>
''' Widget value setter: sends the text v to the variable varp; True when it was taken.
''' </summary>
Public Delegate Function doSet(ByVal varp As Integer, ByVal v As String) As Boolean

Partial Public Module globals
    ''' <summary>
    ''' Creates a new widget of the type registered under typename in widgetl and adds it to parent
    ''' (parent may be Nothing for a root widget). The caller then fills it (fromXML, varname...).
    ''' </summary>
    Public Function newvisc(ByVal parent As wc, ByVal typename As String) As wc
        Dim t As Type = Nothing
        If widgetl Is Nothing OrElse typename Is Nothing OrElse Not widgetl.TryGetValue(typename, t) Then
            Throw New wdgtex(String.Format("Unknown widget type '{0}'", typename), parent, Nothing)
        End If
        Dim w As wc = DirectCast(Activator.CreateInstance(t), wc)
        If parent IsNot Nothing Then parent.addchild(w)
        Return w
    End Function
End Module

''' <summary>
''' Result of a hit-test (wc._doMove): the cursor to show, the widget hit and the part of it
''' (a widget-specific number; in edit mode the move/size/point codes of wc).
''' </summary>
Public Class moveres
    Public c As Cursor
    Public o As wc
    Public nn As Integer
    Public Sub New(ByVal c As Cursor, ByVal o As wc, ByVal nn As Integer)
        Me.c = c
        Me.o = o
        Me.nn = nn
    End Sub
End Class

''' <summary>
''' Double-buffered panel; New NonFlickerPanel(p) takes the place of the designer panel p.
''' </summary>
Public Class NonFlickerPanel
    Inherits Panel
    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        DoubleBuffered = True
    End Sub
    ''' <summary>Copies the place and look of replaced, moves its controls over and puts this panel in its place.</summary>
    Public Sub New(ByVal replaced As Panel)
        Me.New()
        If replaced Is Nothing Then Return
        Name = replaced.Name
        Bounds = replaced.Bounds
        Dock = replaced.Dock
        Anchor = replaced.Anchor
        BackColor = replaced.BackColor
        BorderStyle = replaced.BorderStyle
        AutoScroll = replaced.AutoScroll
        TabIndex = replaced.TabIndex
        Visible = replaced.Visible
        Dim cs(replaced.Controls.Count - 1) As Control
        replaced.Controls.CopyTo(cs, 0)
        Controls.AddRange(cs)
        Dim par As Control = replaced.Parent
        If par IsNot Nothing Then
            Dim idx As Integer = par.Controls.GetChildIndex(replaced)
            par.Controls.Remove(replaced)
            par.Controls.Add(Me)
            par.Controls.SetChildIndex(Me, idx)
        End If
    End Sub
End Class

''' <summary>Custom board definitions.</summary>
Public Class customC
    ''' <summary>
    ''' One board: its device string, its fastest baud rate and its named properties (the format
    ''' strings used to compile, link and upload).
    ''' </summary>
    Public Class nodeC
        Public name As String
        Public device As String
        Public maxbaud As Integer
        Public dict As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Sub New(ByVal name As String)
            Me.name = name
            device = name
            maxbaud = 115200
        End Sub
        ''' <summary>
        ''' Property key of the board; when b is True and the board lacks it, the key itself comes
        ''' back (so a format string can still be used), else an empty string.
        ''' </summary>
        Public Function getdict(ByVal key As String, ByVal b As Boolean) As String
            Dim v As String = Nothing
            If dict.TryGetValue(key, v) Then Return v
            Return If(b, key, String.Empty)
        End Function
    End Class
End Class

''' <summary>
''' A sensor of a simulated robot from a spec "Name@port:option" (port counted from 1, as the
''' list of sensors names it): pt is the zero-based port, op the option; the runner sets the type
''' code tp and keeps the last reading in val.
''' </summary>
Public Class SensorC
    Public name As String
    Public pt As Integer
    Public tp As Integer
    Public op As Integer
    Public val As String = String.Empty
    Public tag As Object
    Public Sub New(ByVal spec As String, ByVal x As Object)
        tag = x
        Dim s As String = If(spec, String.Empty)
        Dim at As Integer = s.IndexOf("@"c)
        name = If(at < 0, s, s.Substring(0, at))
        If at < 0 Then Return
        Dim rest As String = s.Substring(at + 1)
        Dim col As Integer = rest.IndexOf(":"c)
        pt = vali(If(col < 0, rest, rest.Substring(0, col))) - 1
        If col >= 0 Then op = vali(rest.Substring(col + 1))
    End Sub
End Class

''' <summary>The placeholder tab (its Tag) that has no widget surface.</summary>
Public Class bogus
    Public Const tabName As String = "bogus"
End Class

''' <summary>Descriptor of an automatic test run (handed to the auto-test form).</summary>
Public Class test
    Public name As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal name As String)
        Me.name = name
    End Sub
End Class

''' <summary>Widget management helpers (imported by widgets).</summary>
Public Module widgetMgr
End Module

''' <summary>Extension helpers (imported as ext).</summary>
Public Module globalext
End Module
