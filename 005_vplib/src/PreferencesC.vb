' Shows a preferences dialog that copies settings from the shared cb object into its controls,
' lets the user edit them, and writes them back when OK is pressed. fillfields runs on Load, from
' load(), and after a reset to defaults. OK_Button_Click reads each control back into cb, then
' saves, refreshes mfiles and closes. Help links live in the nested urlH as urlI entries, stored
' in cb as "[name]url" items joined by "|". The chosen font travels as a string in Button2.Tag
' between fillfields, the font dialog and OK.
Imports vpwidget

Public Class PreferencesC
    Implements vpwidget.hform

    Public Event hclose() Implements vpwidget.hform.hclose

    ''' <summary>
    ''' fillfields loads this list from cb.helplinks, and OK writes it back, so added or deleted
    ''' links are kept only if OK is pressed.
    ''' </summary>
    Private links As New urlH

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        ' hclose is raised after the form closes, on both the OK and the Cancel paths.
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        ' The handler ignores sender and e, so passing Nothing simply reruns fillfields.
        PreferencesC_Load(Nothing, Nothing)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Using f = New FontDialog
            ' The dialog starts from the font string fillfields put in the tag; on cancel the tag,
            ' and so cb.font, stays unchanged.
            f.Font = str2font(CStr(Button2.Tag))
            If f.ShowDialog(mf) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Button2.Tag = font2str(f.Font)
        End Using
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Try
            ' With nothing selected, cb.autoL keeps its previous value.
            If AutoL.SelectedIndex > -1 Then
                cb.autoL = CStr(AutoL.Items(AutoL.SelectedIndex))
            End If
            cb.showHints = showHintsC.Checked
            ' redrawIdle is set to 20 whatever the controls hold.
            cb.redrawIdle = 20
            cb.maintainBAK = maintainBAK.Checked
            cb.moveOld = moveOld.Checked
            cb.brightness = brightT.Text
            cb.contrast = ContrastT.Text
            cb.gamma = GammaT.Text
            ' inrange with bounds 1 and 20 is applied before CByte, so the byte conversion gets a
            ' limited value.
            cb.tabs = CByte(inrange(vali(tabsize.Text), 1, 20))
            cb.sampleI = vali(sampleT.Text)
            ' If this conversion throws, control jumps to the Catch before cb.Save. Fields already
            ' assigned stay changed in memory but are not saved.
            cb.baud = CInt(extd.unsci(baudB.Text))
            cb.font = CStr(Button2.Tag)
            cb.ccompiler = cCompiler.Text
            cb.clib = cLib.Text
            cb.cloader = cloader.Text
            cb.cspin = cspin.Text
            cb.cspinlib = cspinlib.Text
            cb.propbasic = pbasic.Text
            cb.helplinks = links.urlp
            cb.keepstartview = startview.Checked

            Dim ol = New List(Of String)
            For Each s As String In folderL.Items
                ol.Add(s)
            Next
            ' Entries are joined with ";" here, as the file pane (filesP) splits and writes them,
            ' and split on ";" in fillfields, so a folder round-trips only if it contains no ";".
            cb.otherfirmware = String.Join(";", ol.ToArray)
            cb.Save()
            mfiles.upd()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            close()
        Catch ex As Exception
            extd.errTrace(ex)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        close()
    End Sub

    Private Sub PreferencesC_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Tracer("prefs load", 0)
        fillfields()
        Tracer("prefs load done", 0)
    End Sub

    Private Sub fillfields()
        Dim rates As Integer() = {1, 10, 100, 1000}
        Dim nn As Integer() = {1, 2, 10, 30}
        Try
            extd.disconnectProp()

            Dim n As Integer = 3
            n = 0
            AutoL.Items.Clear()
            ' Each of 1, 2, 10 and 30 is added, and the item whose value equals vali(cb.autoL) is
            ' selected; for example, "10" selects index 2. After Clear, a value not in the list
            ' leaves nothing selected.
            For Each a As Integer In nn
                AutoL.Items.Add(a)
                If vali(cb.autoL) = a Then
                    AutoL.SelectedIndex = n
                End If
                n += 1
            Next
            spinInc.Text = joinc(extd.ldir, "|")

            showHintsC.Checked = cb.showHints

            brightT.Text = cb.brightness
            ContrastT.Text = cb.contrast
            GammaT.Text = cb.gamma
            tabsize.Text = cb.tabs.ToString()
            sampleT.Text = cb.sampleI.ToString()
            maintainBAK.Checked = cb.maintainBAK
            moveOld.Checked = cb.moveOld
            links.urlp = cb.helplinks
            startview.Checked = cb.keepstartview
            cLib.Text = cb.clib
            cCompiler.Text = cb.ccompiler
            cspin.Text = cb.cspin
            cspinlib.Text = cb.cspinlib
            Button2.Tag = cb.font
            cloader.Text = cb.cloader
            pbasic.Text = cb.propbasic
            ' Several rates share a slot: 2000000 and 1000000 both select index 0, and 115200 and
            ' 115000 select index 3. Any other rate leaves the current selection unchanged.
            Select Case cb.baud
                Case 2000000
                    baudB.SelectedIndex = 0
                Case 1000000
                    baudB.SelectedIndex = 0
                Case 460800
                    baudB.SelectedIndex = 1
                Case 230400
                    baudB.SelectedIndex = 2
                Case 115200, 115000
                    baudB.SelectedIndex = 3
                Case 38400
                    baudB.SelectedIndex = 5
                Case 9600
                    baudB.SelectedIndex = 4
            End Select
            Dim o As ListBox = folderL
            o.Items.Clear()
            ' An empty otherfirmware still splits into one empty string, so the list gets one
            ' blank item.
            For Each s As String In cb.otherfirmware.Split(";"c)
                o.Items.Add(s)
            Next
            o = Nothing

            ' Must follow the assignment of links.urlp above, because it rebuilds urlList from
            ' links.
            updatelist()
        Catch ex As Exception
            extd.errTrace(ex)
        End Try
    End Sub

    Private Sub defaultB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles defaultB.Click
        ' The defaults appear in the controls but are not saved until OK.
        cb.Reset()
        fillfields()
    End Sub

    Private Sub delB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles delB.Click
        Dim s As ListBox = folderL
        Dim k = New List(Of String)
        ' The selected items are copied first, because removing items changes SelectedItems while
        ' it is being enumerated.
        For Each o As String In s.SelectedItems
            k.Add(o)
        Next
        For Each o As String In k
            s.Items.Remove(o)
        Next
        s = Nothing
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        PortManager.showports(String.Empty)
    End Sub

    Private Sub updatelist()
        Dim f As ListBox = urlList
        f.Items.Clear()
        ' Entries are added in list order, so an index in urlList matches the same index in
        ' links.ll; urldelete_Click relies on this.
        For Each u As urlI In links.ll
            f.Items.Add(u.str)
        Next
        f.Invalidate()
        f = Nothing
    End Sub

    Private Sub urlAdd_Click(sender As Object, e As EventArgs) Handles urlAdd.Click
        links.ll.Add(New urlI(urlName.Text, urlT.Text))
        updatelist()
    End Sub

    Private Sub urldelete_Click(sender As Object, e As EventArgs) Handles urldelete.Click
        Dim f As ListBox = urlList
        ' SelectedIndex is -1 when no row is selected.
        If f.SelectedIndex > -1 Then
            links.ll.RemoveAt(f.SelectedIndex)
        End If
        f = Nothing
        updatelist()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mdbg.layouts.Clear()
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub

    Public Class urlH
        Public ll As New List(Of urlI)
        ''' <summary>
        ''' The getter joins each entry's str() with "|". The setter rebuilds ll from such a string.
        ''' </summary>
        Public Property urlp As String
            Get
                Dim v = New List(Of String)
                For Each u As urlI In ll
                    v.Add(u.str)
                Next
                Return joinc(v, "|")
            End Get
            Set(value As String)
                ll.Clear()
                For Each s As String In split(value, "|")
                    ' The greedy groups split at the last "]": "[a]b]c" gives name "a]b" and url
                    ' "c". Pieces with no bracketed name are dropped, and a "|" inside a url
                    ' splits that entry.
                    Dim m = System.Text.RegularExpressions.Regex.Match(s, "\[(.*)\](.*)")
                    If m.Success Then
                        ll.Add(New urlI(m.Groups(1).Value, m.Groups(2).Value))
                    End If
                Next
            End Set
        End Property
    End Class

    Public Class urlI
        Public name As String
        Public url As String
        Public Sub New(ByVal n As String, ByVal u As String)
            name = n
            url = u
        End Sub
        Public Function str() As String
            ' Produces the "[name]url" form that urlp parses back.
            str = String.Format("[{0}]{1}", name, url)
        End Function
    End Class

End Class
