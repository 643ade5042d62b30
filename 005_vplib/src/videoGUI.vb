''' <summary>
''' A WinForms control that edits the settings of the OpenCVBgnd object stored under "opencv" in
''' vpwidget.globals.extd.obj, and does nothing when that entry is missing. docfg copies the
''' object's source and mode into the radio buttons and builds one tab per cfgLayout row after the
''' first. The generated controls carry tags of the form "&lt;row&gt;;&lt;entry&gt;" that tle and
''' hsc decode to write cfg(row)(entry). Every change also clears samecfg or samesrc. Colour
''' swatches go through picb and setcfg, which fill preset HSV limits into the sliders and threshold
''' boxes of the selected tab.
''' </summary>
Public Class videoGUI
    Public h, s, v As Integer
    Public Sub New()
        InitializeComponent()

        ' The Browse button keeps its TextBox in Tag, so srcFBclick can serve both this button and
        ' the Browse buttons that generatetabs creates.
        AddHandler srcFB.Click, AddressOf srcFBclick
        AddHandler srcFT.Leave, AddressOf tle
        srcFB.Tag = srcFT
    End Sub

    Public Sub upd()
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub
        statusL.Text = CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).status
    End Sub

    ''' <summary>
    ''' Source strings take three forms: "none", "cam:&lt;camera text&gt;", or any other string,
    ''' which is treated as a file path.
    ''' </summary>
    Public Sub docfg()
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub
        Dim co As OpenCVBgnd = CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd)
        ' Registers this control as the one loaded on the object before any fields are read back.
        co.loaded = Me
        srcFT.Text = String.Empty

        If co.source = "none" Then
            srcPropR.Checked = True
        ElseIf co.source.StartsWith("cam:") Then
            camT.Text = co.source.Substring(4)
            srcWebR.Checked = True
            ' srcRBclick rebuilds "cam:" + camT.Text, which equals the current source, so it
            ' returns early and leaves samesrc unchanged.
            srcRBclick(srcWebR, Nothing)
        Else
            srcFileR.Checked = True
            srcFT.Text = CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).source
        End If

        ' Tabs are built only while just the first tab exists, so later docfg calls do not add
        ' duplicate tabs.
        If CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).licensed AndAlso Tabs.TabCount = 1 Then
            If Not co.cfgLayout Is Nothing Then
                Dim i As Integer = 0
                For Each s As String In co.cfgLayout
                    ' Entry 0 of cfgLayout is skipped, so each generated tab's position matches
                    ' its row index m in ctrll and cfg.
                    If i > 0 Then generatetabs(i, s)
                    i += 1
                Next
            End If
            ' ModeChangeEvent fires here but exits, because cvmode already equals the selected
            ' index.
            Tabs.SelectedIndex = co.cvmode
        End If

        co = Nothing
    End Sub

    Private Sub CamFrmBtn2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ColorDialog1.ShowDialog(Globals.mf)

    End Sub

    ''' <summary>
    ''' cfg must hold "&lt;tab title&gt;;..." with a ";" present, because IndexOf returns -1
    ''' otherwise and Substring(0, -1) throws. spc is the running top offset and grows by sh for
    ''' each control. Filepicker and mosaic entries take an extra row.
    ''' </summary>
    Private Sub generatetabs(ByVal m As Integer, ByVal cfg As String)
        ' The array order must match the index cases in picb: 0 red through 7 black.
        Dim colors(7) As Color
        colors(0) = Color.Red
        colors(1) = Color.Yellow
        colors(2) = Color.Green
        colors(3) = Color.Aqua
        colors(4) = Color.Blue
        colors(5) = Color.Purple
        colors(6) = Color.White
        colors(7) = Color.Black

        Dim tn As Integer = cfg.IndexOf(";")
        Dim tp As New TabPage(cfg.Substring(0, tn))
        cfg = cfg.Substring(tn + 1)
        Dim tprefix As String = m.ToString + ";"

        Dim spc As Integer = 5
        Dim lc As Integer = 5
        Dim tc As Integer = 110
        Dim tw As Integer = 80
        Dim sw As Integer = 80
        Dim sh As Integer = 25

        With tp.Controls
            For Each c In CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).ctrll(m)
                Try
                    Dim l As New Label
                    l.Text = c.name
                    l.Left = lc : l.Top = spc
                    .Add(l)

                    Select Case c.type
                        Case "text"
                            Dim t As New TextBox
                            t.Left = tc : t.Top = spc
                            t.Text = c.def
                            t.Tag = tprefix + c.idx
                            AddHandler t.Leave, AddressOf tle
                            .Add(t)
                            ' setcfg finds the threshold boxes through this name ("low_th" or
                            ' "hi_th").
                            t.Name = c.ext

                        Case "filepicker"
                            spc += sh
                            Dim t As New TextBox
                            t.Left = lc + 20 : t.Top = spc
                            t.Text = c.def
                            t.Tag = tprefix + "filepicker;" + c.idx
                            t.Width = 80
                            .Add(t)
                            AddHandler t.Leave, AddressOf tle

                            Dim b As New Button
                            b.Left = tc : b.Top = spc
                            b.Text = "Browse"
                            b.AutoSize = True
                            b.Tag = t
                            .Add(b)
                            AddHandler b.Click, AddressOf srcFBclick

                        Case "slide"
                            Dim t As New HScrollBar
                            t.Left = tc : t.Top = spc
                            ' The default is "value,min,max".
                            Dim parts() As String = vpwidget.globals.split(c.def, ",")
                            t.Minimum = vpwidget.globals.vali(parts(1))
                            ' A scrollbar's highest reachable Value is Maximum - LargeChange + 1,
                            ' so LargeChange - 1 is added back. With max 255 and LargeChange 10,
                            ' Maximum becomes 264 and dragging still stops at 255.
                            t.Maximum = vpwidget.globals.vali(parts(2)) + t.LargeChange - 1
                            ' Value is set after the bounds, because an out-of-range value would
                            ' throw.
                            t.Value = vpwidget.globals.vali(parts(0))
                            t.Tag = tprefix + c.idx
                            .Add(t)
                            AddHandler t.Scroll, AddressOf hsc

                            ' This value label must directly follow its scrollbar in Controls,
                            ' because hsc updates the control at the scrollbar's index + 1.
                            l = New Label
                            l.Text = t.Value.ToString
                            l.Left = t.Right + 5 : l.Top = spc
                            .Add(l)

                        Case "mosaic"
                            spc += sh
                            Dim cl As Integer = lc
                            For p As Integer = 0 To 7
                                Dim t As New PictureBox
                                ' Every swatch carries the entry's idx as its Name, and picb
                                ' passes that Name to setcfg as the list of slider entries.
                                t.Name = c.idx
                                t.Left = cl : t.Top = spc
                                t.Size = New Size(24, 20)
                                t.Tag = "clr:" + p.ToString
                                t.BackColor = colors(p)
                                AddHandler t.Click, AddressOf picb
                                .Add(t)
                                cl += 25
                                ' Swatch 1 (yellow) starts highlighted.
                                If p = 1 Then t.BorderStyle = BorderStyle.Fixed3D
                            Next
                    End Select

                    spc += sh
                Catch ex As Exception
                    ' The tab title and the rest of the layout string are added to the message so
                    ' a bad layout entry can be found.
                    Throw New Exception(String.Format("Error with ""{0}"" in ""{1}""", tp.Text, cfg), ex)
                End Try
            Next
        End With
        Tabs.TabPages.Add(tp)
    End Sub

    Private Sub rbclk(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub
        CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).samecfg = False
    End Sub

    Private Sub ModeChangeEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tabs.SelectedIndexChanged
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub
        With CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd)
            ' Exits when the index is unchanged, so reselecting the current mode does not mark the
            ' config as changed.
            If .cvmode = Tabs.SelectedIndex Then Exit Sub
            .cvmode = Tabs.SelectedIndex
            .samecfg = False
        End With
    End Sub

    Private Sub srcFTChangeEvt(ByVal sender As Object, ByVal e As System.EventArgs) Handles camT.Leave
        srcWebR.Checked = True
        srcRBclick(srcWebR, e)
    End Sub

    Private Sub srcRBclick(ByVal sender As Object, ByVal e As System.EventArgs) Handles srcFileR.Click, srcPropR.Click, srcWebR.Click
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub
        ' The radio button's Tag picks the source kind: 0 is webcam, 1 is none, and anything else
        ' is the file box.
        Dim t As Integer = CInt(CType(sender, RadioButton).Tag)

        Dim src As String
        Select Case t
            Case 0
                src = "cam:" + camT.Text
            Case 1
                src = "none"
            Case Else
                src = srcFT.Text
        End Select

        With CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd)
            ' An unchanged source returns early, so samesrc is left as it was.
            If .source = src Then Exit Sub
            .source = src
            .samesrc = False
        End With
    End Sub

    Private Sub srcFBclick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As TextBox = CType(CType(sender, Button).Tag, TextBox)
        Dim at As String = Globals.getFile(vpwidget.globals.extd.plugindir, t.Text, String.Empty, True)
        t.Text = at
        ' Pushes the chosen path into the OpenCV settings straight away, as leaving the box would.
        tle(t, Nothing) ' Update opencv instance
    End Sub

    Private Sub setcfg(ByVal cvmode As Integer, ByVal c1 As Integer, ByVal c2 As Integer, ByVal c3 As Integer, _
                        ByVal c4 As Integer, ByVal c5 As Integer, ByVal c6 As Integer, ByVal filt As String)

        ' filt is a whitespace-separated list of cfg entries. The slider whose tagged entry equals
        ' the k-th listed entry gets vals(k). For example, with filt "3 4 5 6 7 8", the slider
        ' tagged "2;5" gets vals(2) = c3.
        Dim vals() As Integer = {c1, c2, c3, c4, c5, c6}
        For Each c As Control In Tabs.SelectedTab.Controls
            If TypeOf c Is ScrollBar Then
                Dim t As String = c.Tag
                ' A slider tag must contain ";" followed by a number, or this indexing throws.
                Dim t1 As Integer = vpwidget.globals.vali(t.Split(";"c)(1))
                Dim cnt As Integer = 0
                For Each s As String In filt.Split
                    If vpwidget.globals.val(s) = t1 Then
                        CType(c, ScrollBar).Value = vals(cnt)
                        ' Calling hsc directly also writes the value into cfg and refreshes the
                        ' slider's label.
                        hsc(c, Nothing)
                        Exit For
                    End If
                    cnt += 1
                Next


            ElseIf c.Name = "low_th" Then
                With CType(c, TextBox)
                    ' The hue window is widened by cvmode and wraps at 180: for red, (170 + 180 -
                    ' 10) Mod 180 = 160, and on the high side (10 + 180 + 10) Mod 180 = 20. A high
                    ' hue of 180 means the full range, and both hues are then kept as given.
                    .Text = String.Format("{0};{1};{2}", If(c4 >= 180, c1, (c1 + 180 - cvmode) Mod 180), c2, c3)
                    tle(CType(c, TextBox), Nothing)
                End With
            ElseIf c.Name = "hi_th" Then
                With CType(c, TextBox)
                    .Text = String.Format("{0};{1};{2}", If(c4 >= 180, c4, (c4 + 180 + cvmode) Mod 180), c5, c6)
                    tle(CType(c, TextBox), Nothing)
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' First clears the border on every PictureBox in the current tab, then applies the preset for
    ''' the clicked swatch and marks it with a 3D border.
    ''' </summary>
    Private Sub picb(ByVal sender As Object, ByVal ea As System.EventArgs)
        Dim c As PictureBox = CType(sender, PictureBox)

        Dim spread = 10
        For Each a As Control In Tabs.SelectedTab.Controls
            If TypeOf a Is PictureBox Then CType(a, PictureBox).BorderStyle = BorderStyle.None
        Next

        ' Swatch tags look like "clr:<p>", and p selects a preset.
        Dim t As Double = vpwidget.globals.val(c.Tag.ToString.Split(":"c)(1))
        If t = 0 Then
            'RED   
            setcfg(spread, 170, 120, 50, 10, 255, 255, c.Name)
        ElseIf t = 1 Then
            'YELLOW 1
            setcfg(spread, 20, 120, 50, 40, 255, 255, c.Name)
        ElseIf t = 2 Then
            'GREEN  2
            setcfg(spread, 50, 120, 50, 80, 255, 255, c.Name)
        ElseIf t = 3 Then
            'AQUA  3
            setcfg(spread, 80, 120, 50, 110, 255, 255, c.Name)
        ElseIf t = 4 Then
            'BLUE 4
            setcfg(spread, 110, 120, 50, 140, 255, 255, c.Name)
        ElseIf t = 5 Then
            'PURPLE  5
            setcfg(spread, 140, 120, 50, 170, 255, 255, c.Name)
        ElseIf t = 6 Then
            'WHITE  6
            setcfg(spread, 0, 0, 200, 180, 20, 255, c.Name)
        ElseIf t = 7 Then
            'BLACK  7
            setcfg(spread, 0, 0, 0, 180, 120, 120, c.Name)
        Else
            ' Something else
            Dim col As Color = c.BackColor
            ' For any other index, the swatch colour is converted from RGB to HSV into the fields
            ' h, s and v. No limits are written in this case.
            Dim r, g, b As Integer
            r = col.R
            g = col.G
            b = col.B

            Dim myMin As Integer
            ' When two channels tie for the largest, the later test picks them. For example, r = g
            ' > b fails the first test and sets v = g.
            If (r > g) And (r > b) Then
                v = r
            ElseIf g > b Then
                v = g
            Else
                v = b
            End If

            If (r < g) And (r < b) Then
                myMin = r
            ElseIf g < b Then
                myMin = g
            Else
                myMin = b
            End If

            If v = 0 Then
                s = 0
            Else
                ' Saturation is scaled to 0-255. The Double result is rounded when stored in the
                ' Integer field.
                s = (v - myMin) / v * 255
            End If

            If v - myMin = 0 Then
                ' A grey colour has no hue, so it is given -1. The \ at the end truncates toward
                ' zero, so that -1 becomes 0.
                h = -1
            Else
                If r = v Then
                    h = 60 * (g - b) / (v - myMin)
                ElseIf g = v Then
                    h = 60 * (2 + (b - r) / (v - myMin))
                Else
                    h = 60 * (4 + (r - g) / (v - myMin))
                End If

                ' Wraps negative hues. For example, (255, 0, 128) gives 60 * -128 / 255, which
                ' rounds to -30, and adding 360 gives 330, which halves to 165.
                If h < 0 Then h += 360

            End If
            ' Halves the hue to the 0-179 scale used by the presets. For example, orange (255,
            ' 128, 0) gives 30, then 15.
            h = h \ 2
        End If
        c.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub hsc(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub

        Dim t As HScrollBar = CType(sender, HScrollBar)
        Dim tg As String = t.Tag
        ' Tags without "<row>;<entry>" are ignored and write nothing.
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(tg, "(\d+);(\d+)")
        If m.Success Then
            Dim m1 As Integer = vpwidget.globals.vali(m.Groups(1).Value)
            Dim m2 As Integer = vpwidget.globals.vali(m.Groups(2).Value)

            With CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd)
                .cfg(m1)(m2) = t.Value.ToString
                .samecfg = False
            End With

            ' Updates the value label that generatetabs placed right after the scrollbar.
            m1 = t.Parent.Controls.IndexOf(t)
            t.Parent.Controls.Item(m1 + 1).Text = t.Value.ToString
        End If
    End Sub

    Private Sub tle(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not vpwidget.globals.extd.obj.ContainsKey("opencv") Then Exit Sub
        Dim t As TextBox = CType(sender, TextBox)
        Dim tg As String = t.Tag
        ' The source file box is handled separately: its text becomes the source, the file radio
        ' button is selected, and samesrc is cleared.
        If t Is srcFT Then
            With CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd)
                .source = t.Text
                srcFileR.Select()
                .samesrc = False
            End With
            Exit Sub
        End If
        ' m is parsed from the tag by pvali and is used as the cfg row.
        Dim m As Integer = vpwidget.globals.pvali(tg)
        Dim tag_type As String
        Try
            ' Tags with no second ";" field end the handler without writing anything.
            tag_type = vpwidget.globals.split(tg, ";")(1)
        Catch
            Exit Sub
        End Try

        If tag_type = "filepicker" Then
            Dim tag_param As Integer = vpwidget.globals.vali(vpwidget.globals.split(tg, ";")(2))
            ' File picks are stored with an "ft:" prefix.
            CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).cfg(m)(tag_param) = "ft:" + t.Text

        Else
            ' The tag's second field and the box's text are both split on whitespace and paired in
            ' order. For example, a field "4 5" and text "10 20" set cfg(m)(4) = "10" and
            ' cfg(m)(5) = "20". Entries beyond the number of text tokens are left unchanged.
            Dim parts() As String = tag_type.Split
            Dim vals() As String = t.Text.Split
            Dim cnt As Integer
            For Each s As String In parts
                ' Splitting on whitespace keeps empty tokens when spaces repeat, so these are
                ' skipped without using up a value.
                If s = String.Empty Then Continue For
                Dim p = vpwidget.globals.vali(s)
                If cnt > vals.Length - 1 Then Exit For
                CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).cfg(m)(p) = vals(cnt)
                cnt += 1
            Next
        End If
        CType(vpwidget.globals.extd.obj("opencv"), OpenCVBgnd).samecfg = False
    End Sub

End Class
