' A serial-port manager dialog, plus shared helpers that put a port button on a host toolbar.
' Clicking the button runs a blocking progress task that reloads the port list from saved
' configuration, then opens the dialog on the current port. The first tab lists present ports for
' selection and the second edits each port's settings; switching tabs saves edits and rebuilds the
' lists. OK writes the list back to settings, makes the chosen entry current and refreshes the
' button caption. The shared fields portdrop, upx and sx link these steps.
Imports vpwidget
Imports vpwidget.globals

Public Class PortManager : Implements hform
    Public Shared portdrop As ToolStripButton
    ''' <summary>
    ''' Callback given to init. The upload button calls it with "rx,tx" text, and whether it is set
    ''' decides if the upload and Bluetooth fields are visible.
    ''' </summary>
    Public Shared upx As fd
    ''' <summary>
    ''' Port being viewed or edited; savesettings writes into this object and OK makes it the
    ''' current port.
    ''' </summary>
    Public ci As portd = d.portd
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
       
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Delegate Function fd(ByVal t As String) As String()
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Event hclose() Implements vpwidget.hform.hclose

    Public Sub load() Implements vpwidget.hform.load
    End Sub
    ''' <summary>
    ''' The button is always created, so updateport can set its caption, but it reaches a toolbar
    ''' only when mainf is given. Returns False on every path.
    ''' </summary>
    Public Shared Function init(ByVal mainf As ToolStrip, ByVal _upxbee As fd) As Boolean
        upx = _upxbee
        If mainf IsNot Nothing Then mainf.Items.Add(New ToolStripSeparator())
        portdrop = New ToolStripButton()
        portdrop.ToolTipText = "Please manage the available serial ports"
        AddHandler portdrop.Click, AddressOf manageport
        If mainf IsNot Nothing Then
            If extd.mode = 2 Then portdrop.BackColor = Color.LightGoldenrodYellow

            mainf.Items.Add(portdrop)
        End If
        Return False
    End Function
    Public Shared Sub manageport(ByVal source As System.Object, ByVal e As System.EventArgs)
        showports(String.Empty)
    End Sub

    ''' <summary>
    ''' s is a message for Label6, and an empty string hides the label. It is kept in sx because the
    ''' completion callback receives only an integer.
    ''' </summary>
    Public Shared Sub showports(ByVal s As String)
        sx = s
        ProgressD.run(Globals.md, "Detecting available serial ports...", ProgressD.opt.block, AddressOf dop, String.Empty, AddressOf dc)
    End Sub
    ''' <summary>
    ''' Opens the dialog only when v is 1. Using disposes the form once the modal call returns.
    ''' </summary>
    Private Shared Sub dc(ByRef v As Integer)
        If v = 1 Then
            Using p As New PortManager
                p.ci = d.portd
                p.populatefromlist()
                p.Label6.Visible = sx > String.Empty
                p.Label6.Text = sx
                CType(Globals.mf, mform).showdialog2(p)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Runs under the progress dialog and rebuilds the detected ports from the saved config text.
    ''' </summary>
    Private Shared Function dop() As Boolean
        extd.portlist.refresh(My.Settings.portcfg)
        Return True
    End Function
    Shared sx As String

    ''' <summary>
    ''' For a port named COM3 the caption is "Using COM3", with " (Auto detected)" added when auto
    ''' mode is on and the current port is not extd.autobot. The port's cfg is also stored under
    ''' "port".
    ''' </summary>
    Public Shared Function updateport() As Boolean
        If portdrop Is Nothing Then Return False
        portdrop.Text = "Using " & d.portd.name & If(extd.portlist.isautomode And d.portd IsNot extd.autobot, " (Auto detected)", String.Empty)
        portdrop.Invalidate()
        Globals.setMy("port", d.portd.cfg)
    End Function
#Region "Port configuration"
    ''' <summary>
    ''' Bluetooth pins are stored as "rx,tx" when the box is checked and as empty text otherwise;
    ''' the baud text is parsed through vali.
    ''' </summary>
    Private Sub savesettings()

        ci.includeInAuto = includeInAuto.Checked
        ci.bluetooth = If(useBT.Checked, String.Format("{0},{1}", rxT.Text, TXt.Text), String.Empty)
        ci.name = nameT.Text
        ci.portbaud = vali(speedC.Text)
    End Sub
    Private Sub displayinfo()

        includeInAuto.Checked = ci.includeInAuto
        ' With fewer than two comma parts, the pin boxes keep their earlier text.
        If ci.bluetooth > String.Empty Then
            useBT.Checked = True
            useBT.Checked = True
            Dim k() = ci.bluetooth.Split(","c)
            If k.Length > 1 Then
                rxT.Text = k(0)
                TXt.Text = k(1)
            End If

        Else
            ' Passing through True makes CheckedChanged fire even if the box was already
            ' unchecked, so s7 still updates the pin controls.
            useBT.Checked = True
            useBT.Checked = False
            TXt.Text = String.Empty
            rxT.Text = String.Empty
        End If
        nameT.Text = ci.name
        portT.Text = ci.port
        descT.Text = ci.description
        speedC.Text = ci.portbaud.ToString
    End Sub
    ''' <summary>
    ''' Saves edits into the old ci before switching, then picks the new port from Tag, whose order
    ''' matches the items.
    ''' </summary>
    Private Sub s1(ByVal b As Object, ByVal c As EventArgs) Handles portDetailsL.SelectedIndexChanged
        savesettings()
        If portDetailsL.SelectedIndex = -1 Then Return
        ci = CType(portDetailsL.Tag, List(Of portd))(portDetailsL.SelectedIndex)
        displayinfo()
    End Sub
    Private Sub s2(ByVal b As Object, ByVal c As EventArgs) Handles ListBox2.DoubleClick
        displayinfo(Nothing, Nothing)
        OK_Button_Click(Nothing, Nothing)
    End Sub
    Private Sub displayinfo(ByVal b As Object, ByVal c As EventArgs) Handles ListBox2.SelectedIndexChanged
        If ListBox2.SelectedIndex = -1 Then Return
        ci = CType(ListBox2.Tag, List(Of portd))(ListBox2.SelectedIndex)
    End Sub

    Private Sub s3(ByVal b As Object, ByVal c As EventArgs) Handles autoC.CheckedChanged
        extd.portlist.isautomode = autoC.Checked
    End Sub

    ''' <summary>
    ''' Lists only present ports, keeping Tag aligned with the items by index, and reselects the
    ''' entry whose port matches ci.
    ''' </summary>
    Private Sub populatefromlist()
        Dim p As New List(Of portd)
        Dim nt As String = String.Empty
        Me.ListBox2.Items.Clear()

        autoC.Checked = extd.portlist.isautomode
        Dim h As portd
        For Each h In extd.portlist.d.Values
            If Not h.present Then Continue For
            ListBox2.Items.Add(h.list)
            p.Add(h)
            If h.port = ci.port Then nt = h.list

        Next
        ListBox2.Tag = p
        If nt > String.Empty Then ListBox2.SelectedItem = nt

    End Sub
    ''' <summary>
    ''' Tab 0 saves edits and rebuilds the selection list. Any other tab lists every present port
    ''' for editing, but only non-Bluetooth ports for upload.
    ''' </summary>
    Private Sub s4(ByVal b As Object, ByVal c As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            savesettings()
            populatefromlist()
        Else
            displayinfo()
            portDetailsL.Items.Clear()
            uploadPort.Items.Clear()
            Dim k As New List(Of portd)
            Dim t As New List(Of portd)
            Dim sel As String = String.Empty
            Dim f As String = String.Empty
            Dim p As portd
            For Each p In extd.portlist.d.Values
                If Not p.present Then Continue For

                portDetailsL.Items.Add(p.name)
                ListBox2.Items.Add(p.list)
                If p.bluetooth = String.Empty Then
                    uploadPort.Items.Add(p.name)
                    t.Add(p)
                    If p.port = d.portd.port Then f = p.name
                End If
                k.Add(p)
                If p.port = ci.port Then sel = p.name
            Next
            uploadPort.Tag = t
            portDetailsL.Tag = k
            ListBox2.Tag = k
            If sel > String.Empty Then portDetailsL.SelectedItem = sel Else portDetailsL.SelectedIndex = -1
            If f > String.Empty Then uploadPort.SelectedItem = f

        End If
    End Sub

    Private Sub OK_Button_Click(ByVal b As Object, ByVal c As EventArgs) Handles OK_Button.Click
        ' Detail fields are saved only while their tab is shown.
        If TabControl1.SelectedIndex = 1 Then savesettings()
        My.Settings.portcfg = extd.portlist.text

        My.Settings.Save()
        DialogResult = Windows.Forms.DialogResult.OK
        close()
        d.portd = ci
        updateport()
    End Sub


    Private Sub s6(ByVal b As Object, ByVal c As EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub

    ''' <summary>
    ''' Enabled follows the checkbox, while visibility depends only on whether an upload callback
    ''' exists.
    ''' </summary>
    Private Sub s7(ByVal b As Object, ByVal c As EventArgs) Handles useBT.CheckedChanged
        Dim v As Boolean = useBT.Checked
        rxT.Enabled = v
        TXt.Enabled = v
        rxl.Enabled = v
        txl.Enabled = v
        uploadPort.Enabled = v
        uploadUSB.Enabled = v
        v = upx IsNot Nothing

        TXt.Visible = v
        rxT.Visible = v
        txl.Visible = v
        rxl.Visible = v
        uploadPort.Visible = v
        uploadUSB.Visible = v
    End Sub
    ''' <summary>
    ''' Makes the chosen upload port current only while upx runs, then restores the previous port.
    ''' </summary>
    Private Sub s8(ByVal b As Object, ByVal c As EventArgs) Handles uploadUSB.Click
        If uploadPort.Text = String.Empty Then Return
        Dim a = d.portd
        d.portd = CType(uploadPort.Tag, List(Of portd))(uploadPort.SelectedIndex)
        upx(String.Format("{0},{1}", rxT.Text, TXt.Text))
        d.portd = a
    End Sub

    Sub focus() Implements hform.focus

    End Sub



#End Region

End Class
