' Keeps an editable list of channels, each shown as a row of widgets built from XML templates, and
' lays the rows out inside the editor's area. Templates come in through _fromXML. addch turns a
' channel config string into a header label plus one widget per display mode, each bound to the
' channel's data, and aab then positions all rows. editList round-trips the whole list as one
' string per channel, and toggle hides or restores one data channel while keeping its string.
Imports vpwidget.globals
Imports System.Drawing
Imports vpwidget
Imports System.Drawing.Drawing2D
Imports System.Xml


''' <summary>
''' List of channels and they're controls
''' </summary>
Public Class editorV : Inherits vpwidget.wc
    ''' <summary>
    ''' Template elements in document order; addctrl takes the first whose displayMode matches, and
    ''' addch falls back to the first one's mode.
    ''' </summary>
    Public templates As New List(Of vpwidget.xmlelement2)
    Public ch As New List(Of editCh)
    ''' <summary>
    ''' Count of entries in ch, used as the loop bound in lookup, toggle and addch.
    ''' </summary>
    Public numch As Integer

    Public Sub New()
        MyBase.New("channel editor", "chEditor", "editor", False, False)
        vpwidget.globals.extd.editor = Me

    End Sub
    Public Property editList() As List(Of String)
        Get
            Dim r As New List(Of String)
            For Each e In ch
                r.Add(e.ToString)
            Next
            Return r
        End Get
        Set(ByVal value As List(Of String))
            ' Holds the string being parsed so the error message can name it.
            Dim xc As String = String.Empty
            Try
                ' Setting replaces everything: old widgets are deleted before the new strings are
                ' added in order.
                If Not gChild Is Nothing Then
                    For Each x In gChild
                        x._del()
                    Next
                End If
                numch = 0
                ch.Clear()
                gChild = New List(Of wc)
                For Each xc In value
                    addch(xc)
                Next
            Catch ex As vpwidget.globals.vpcfgex
                Throw New vpwidget.globals.vpcfgex("vpcfg error in chEditor/" & ex.Message)
            Catch ex As Exception
                Throw New vpwidget.globals.vpcfgex("unable to parse chEditor cfg: " & xc & " (" & ex.Message)
            End Try
        End Set
    End Property

    Public Sub rmch(ByVal n As Integer)
        ' Any exception here, such as an index out of range, is swallowed.
        Try
            Dim cc = ch(n)
            For Each c In cc.wcl
                c.parent.gChild.Remove(c)
                c._del()
            Next
            cc = Nothing
            ch.RemoveAt(n)
            numch -= 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stacks channel rows top to bottom, moving scrR as a cursor and restoring its location at the
    ''' end so only its height changes. A channel with exactly one extra widget puts it 35 right of
    ''' the label; otherwise the widgets go on a line below, indented 10, and wrap back to that
    ''' indent when a right edge passes the editor's.
    ''' </summary>
    Private Sub aab(ByVal b As Rectangle)
        Dim op As Point = scrR.Location
        Dim i, h As Integer
        Dim w As Integer = scrR.X
        For Each ci As editCh In ch
            scrR.X = w
            ci.wcl(0)._ToScreen(b, True)  ' only 1st one is visible so far
            If ci.wcl.Count = 2 Then
                scrR.Offset(35, 2)
                With ci.wcl(1)
                    ._ToScreen(b, False)
                    h = .scrR.Height + 2
                End With
            Else
                scrR.Offset(10, ci.wcl(0).scrR.Height)
                Dim sx As Integer = scrR.X
                h = 0
                For i = 1 To ci.wcl.Count - 1
                    With ci.wcl(i)
                        ._ToScreen(b, False)
                        ' On wrap the widget moves down by the row height so far and its geometry
                        ' is recomputed.
                        If .scrR.Right > op.X + scrR.Width Then
                            .scrR.X = sx
                            .scrR.Y += h
                            scrR.Y += h
                            h = 0
                            .dopoints()
                            ._updateRect(b, True)
                        End If
                        ' Row height is the tallest widget plus 10; heights 20 then 25 give h = 30
                        ' after the first, and 25 does not raise it.
                        If .scrR.Height > h Then
                            h = .scrR.Height + 10
                        End If
                        scrR.X = .scrR.Right + 5
                    End With
                Next
            End If
            scrR.Y += h
        Next
        'sizing..
        scrR.Height = scrR.Y - op.Y
        scrR.Location = op
    End Sub


#Region "load/save"

    Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
        If Not gChild Is Nothing Then
            For Each w As wc In gChild
                w._Paintimg(tgfx)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Stores the list in the config under this widget's name rather than returning it.
    ''' </summary>
    Public Overrides Function _tocfg(ByVal name As String) As String
        vpwidget.globals.d.cfg.set_cfglist(Me.name, Me.editList)
        Return Nothing
    End Function

    Public Overrides Sub _frcfg(ByVal s As System.Collections.Generic.Dictionary(Of String, String))
        ' Reads under the fixed key chEditor, ignoring s.
        Me.editList = vpwidget.globals.d.cfg.get_cfglist("chEditor")
        _ToScreen(vpwidget.globals.extd.scrr, True)
    End Sub
    Public Overrides Sub _fromXML(ByVal elem As vpwidget.xmlelement2)
        For Each x As vpwidget.xmlelement2 In elem.ChildNodes
            templates.Add(x)
        Next
        templatexml = elem.InnerXml
    End Sub

#End Region

    Public Sub rmEdit(ByVal id As Integer)
        ch.RemoveAt(id)
    End Sub

    ''' <summary>
    ''' Throws when the name is absent; lookupint searches all of ch and returns -1 instead.
    ''' </summary>
    Public Function lookup(ByVal s As String) As Integer
        For i = 0 To numch - 1
            If ch(i).ext.name = s Then
                Return i
            End If
        Next
        Throw New Exception("couldn't look up channel " & s)
    End Function

    Public Function lookupint(ByVal s As String) As Integer
        For i = 0 To ch.Count - 1
            If ch(i).ext.name = s Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Compares by identity with data channel c. If it is shown, its config string is saved into
    ''' ecfgs and the row removed; otherwise the row is rebuilt from that saved string.
    ''' </summary>
    Public Sub toggle(ByVal c As Integer)
        For i = 0 To numch - 1
            If ch(i).ext Is vpwidget.globals.d.dat.ch(c) Then
                vpwidget.globals.d.dat.ch(c).ecfgs = ch(i).ToString
                rmch(i)
                aab(parent.scrR)
                Return
            End If
        Next
        addch(vpwidget.globals.d.dat.ch(c).ecfgs)
        aab(parent.scrR)
    End Sub

    Public Sub addch(ByVal item As String)
        Dim ni As New editCh
        ni.parse(item)
        ' A channel with the same name is replaced, keeping names unique.
        For i = 0 To numch - 1
            If ch(i).ext.name = ni.ext.name Then
                rmch(i)
                Exit For
            End If
        Next
        ' wcl(0) is the header label named CH<index>. and sized to its measured text.
        addctrl(ni, "label") ' label is largest
        With ni.wcl(0)
            .name = "CH" & vpwidget.globals.d.dat.ch.IndexOf(ni.ext) & "."
            Dim x As SizeF = Globals.globalgfx.MeasureString(.name, .fontr)
            .relR.Width = CInt(x.Width)
            .relR.Height = CInt(x.Height)
        End With
        ch.Add(ni)
        numch += 1

        ' An empty mode array has upper bound -1; it then needs at least one template.
        If ni.mode.GetUpperBound(0) = -1 Then
            Dim sar(0) As String
            sar(0) = templates(0).GetAttribute("displayMode")
            ni.mode = sar
        End If
        ' nn is the wcl index, one past the mode's position because of the header; modes {label,
        ' bar} give wcl(1) named CH<n>^ and wcl(2) the bar.
        Dim nn As Integer = 1
        For Each ss As String In ni.mode
            addctrl(ni, ss)
            If ss = "label" Then
                If Not ni.vch Is Nothing Then
                    ni.wcl(nn).name = "CH" & vpwidget.globals.d.dat.ch.IndexOf(ni.vch) & "^"
                Else
                    ni.wcl(nn).name = "CH" & vpwidget.globals.d.dat.ch.IndexOf(ni.ext) & "^"
                End If
            End If

            nn += 1
        Next
    End Sub
    ''' <summary>
    ''' With c Nothing the widget is built but not attached. Otherwise NaN bounds default to 0..100,
    ''' and vvarp follows vch when set, else equals varp.
    ''' </summary>
    Public Sub addctrl(ByVal c As editCh, ByVal m As String)
        Dim xml As vpwidget.xmlelement2 = Nothing
        For Each xml In templates
            If xml.GetAttribute("displayMode") = m Then
                Dim newctrl = vpwidget.globals.newvisc(Me, xml.Name)
                newctrl.fromXML(xml, Nothing, Nothing, True)
                If c Is Nothing Then ' template only
                    If m = "label" Then
                        newctrl.name = newctrl.labelstr
                    End If
                    Return
                End If
                newctrl.maxV = If(Double.IsNaN(c.ext.maxv), 100, c.ext.maxv)
                newctrl.minV = If(Double.IsNaN(c.ext.minv), 0, c.ext.minv)
                If Not c.labelstr Is Nothing Then
                    newctrl.labelstr = c.labelstr
                    newctrl.parselabel(0D)
                End If
                newctrl.name = String.Empty
                newctrl.varname = c.ext.name
                newctrl.getFunc = AddressOf Me.readV
                newctrl.setFunc = AddressOf Me.send
                newctrl.varp = vpwidget.globals.d.dat.lookupInt(newctrl.varname)
                If c.vch Is Nothing Then
                    newctrl.vvarp = newctrl.varp
                Else
                    newctrl.vvarp = vpwidget.globals.d.dat.lookupInt(c.vch.name)
                End If
                c.wcl.Add(newctrl)
                Return
            End If
        Next
        Throw New Exception("no such template: " & m)
    End Sub

End Class
