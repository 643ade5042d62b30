Imports System
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Resources
Imports System.Windows.Forms

Imports vpwidget
Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Core

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class propscope
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform

    ''' <summary>
    ''' This container holds designer-created non-control parts such as the timers, tooltip, help
    ''' provider and image list. Dispose releases them through it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel10 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel8 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' Docked None because it sits in ToolStripContainer1's top panel, which places it instead of
    ''' the form. MainMenuStrip also names it the form's main menu, so Alt and the ampersand letters
    ''' in the item texts reach its items.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' FixedPanel Panel1 means only Panel2, which holds the tabs, grows or shrinks when the form is
    ''' resized. Panel1 starts collapsed with a minimum size of 0, so it takes no width until
    ''' something un-collapses it.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents RestartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Its ShortcutKeys of F1 fires the Click, and so helphelp_Click, while the form is active,
    ''' even when the Help menu is closed.
    ''' </summary>
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HelpL As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Created with the components container, so Dispose releases it along with the timers and
    ''' image list.
    ''' </summary>
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so a slow handler delays painting and
    ''' input.
    ''' </summary>
    Friend WithEvents Hover As System.Windows.Forms.Timer
    ''' <summary>
    ''' Unlike ToolTip, the timers and iList, this is constructed without the components container,
    ''' so components.Dispose does not reach it.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    ''' <summary>
    ''' Neither Enabled nor Interval is set in InitializeComponent, so this timer starts stopped
    ''' with the Timer default of 100 ms until other code changes it.
    ''' </summary>
    Friend WithEvents UpdateFrame As System.Windows.Forms.Timer
    Friend WithEvents iList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The field is typed as TabControl but holds an activetabs object. The tabs and app_tabs
    ''' fields take this same object as activetabs, so building a plain TabControl here would break
    ''' that assignment.
    ''' </summary>
    Friend WithEvents psTabs As System.Windows.Forms.TabControl
    Friend WithEvents HelpManualPDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FullScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StreamToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Only the top tool strip panel is used, since the left and right panels are hidden. The
    ''' content panel is 679 pixels high against the container's 703, and the 24-pixel gap matches
    ''' the menu strip's height.
    ''' </summary>
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents PlugInMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ManageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadFirmwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Two Click handlers are attached to this item, and they run in the order they were added.
    ''' fileio.doOpen finishes before Tabchange(Nothing, Nothing) runs, and an exception in doOpen
    ''' stops the second handler from running.
    ''' </summary>
    Friend WithEvents OpenItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IdentifyT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TriggerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AquisitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CursorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Channel1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExternalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Channel2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RiseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutomaticToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These three sit under Trigger &gt; Position. Elsewhere they are reached as ckbat, ckpow and
    ''' ckxy, and ckxy is also propxy, so both of those names change the same item.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContinuousToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StoppedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SingleShotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BothToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExternalCardInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public cfg() As Byte
    Public geneditD As vplib.genEdit

    Public oldch2 As vpwidget.graphCh
    ''' <summary>
    ''' Assigned in New only after InitializeComponent has run, so it is still Nothing while the
    ''' designer setup runs.
    ''' </summary>
    Public psadc As vplib.propscopeadc
    ''' <summary>
    ''' GetFocus returns the focused window only if it belongs to the calling thread's message
    ''' queue. Otherwise it returns IntPtr.Zero.
    ''' </summary>
    Public Declare Function GetFocus Lib "user32" () As IntPtr
    ''' <summary>
    ''' Only fn is assigned during construction. Stat stays Nothing until some other code sets it.
    ''' </summary>
    Public stat, fn As String
    ''' <summary>
    ''' SendMessage waits until the target window has processed the message, so a call aimed at a
    ''' busy or hung window blocks the caller. SetLastError lets Marshal.GetLastWin32Error read the
    ''' failure code afterwards.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' This starts at zero for every new form. Nothing in the constructor changes it.
    ''' </summary>
    Public delay As Integer = 0

    ''' <summary>
    ''' Setup order matters here. Designer controls come first, then the main-form registration and
    ''' device switch, then the ADC object, then globals and the setup path.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Control.CheckForIllegalCrossThreadCalls = False

        ' Keep this before the switchdevice call and before propscopeadc is built, so both run
        ' with this form already registered as the main window.
        vpwidget.globals.extd.mainform = Me
        ' A mode2 of 1 picks "prosigmad2"; any other value, including 0, picks "prosigmad3". The
        ' second argument is "prosigmad3" either way.
        vpwidget.globals.extd.switchdevice(If(vpwidget.globals.extd.mode2 = 1, "prosigmad2", "prosigmad3"), "prosigmad3")
        ' Built only after the device switch, so it is created against whichever model was just
        ' selected.
        psadc = New vplib.propscopeadc

        ' Set after psadc is built, so any code that reaches this form through Globals.mpscope
        ' finds psadc already in place.
        Globals.mpscope = Me
        ' This is set after the propscopeadc constructor has run, so that constructor saw whatever
        ' value vpmode held before.
        vpwidget.globals.extd.vpmode = 1
        ' The nested pcmb calls join appdir with "socket" and then "setup", so fn holds the setup
        ' location under the application folder rather than the working directory.
        fn = Globals.pcmb(Globals.pcmb(vpwidget.globals.extd.appdir, "socket"), "setup")

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing is False on the finalizer path, and managed components must not be touched
        ' there. Components stays Nothing when the designer added no container-held parts.
        If disposing AndAlso components IsNot Nothing Then
            ' This disposes each part created with Me.components: ToolTip, the Hover and
            ' UpdateFrame timers, and iList.
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own handle is released even when
        ' components was Nothing.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The one set of controls above, laid out: the menu on top, the widget library (shown in
    ''' edit mode) left of the instrument tabs, every menu item hooked to its handler in
    ''' propscope.3.vb. The table panels and status labels are created but not shown, as in m1.
    ''' The names the code uses for some of them (tabs, app_tabs, split, propxy, the ck items,
    ''' ToolStripStatusTime) are set at the end.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.RestartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.HelpL = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Hover = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.UpdateFrame = New System.Windows.Forms.Timer(Me.components)
        Me.iList = New System.Windows.Forms.ImageList(Me.components)
        Me.psTabs = New activetabs()
        Me.HelpManualPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.FullScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StreamToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.PlugInMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ManageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.LoadFirmwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectM = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopM = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IdentifyT = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TriggerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EdgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AquisitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CursorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Channel1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExternalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Channel2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RiseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutomaticToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContinuousToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StoppedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SingleShotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BothToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExternalCardInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.EditMenu, Me.ViewMenu, Me.ToolsToolStripMenuItem, Me.PlugInMenu, Me.HelpMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(807, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RestartToolStripMenuItem, Me.LoadFirmwareToolStripMenuItem, Me.ConnectM, Me.StopM, Me.ToolStripSeparator5, Me.SaveItem, Me.OpenItem, Me.StreamToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripSeparator9, Me.ExitToolStripMenuItem})
        Me.FileMenu.Text = "&File"
        Me.RestartToolStripMenuItem.Text = "&Restart"
        Me.LoadFirmwareToolStripMenuItem.Text = "&Load Firmware"
        Me.ConnectM.Text = "&Connect"
        Me.StopM.Text = "&Disconnect"
        Me.SaveItem.Text = "&Save Data..."
        Me.OpenItem.Text = "&Open Data..."
        Me.StreamToolStripMenuItem.Text = "S&tream..."
        Me.PrintToolStripMenuItem.Text = "&Print..."
        Me.ExitToolStripMenuItem.Text = "E&xit"
        Me.EditMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.CopyDataToolStripMenuItem})
        Me.EditMenu.Text = "&Edit"
        Me.CopyToolStripMenuItem.Text = "&Copy Image"
        Me.CopyDataToolStripMenuItem.Text = "Copy &Data"
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FullScreenToolStripMenuItem, Me.MonitorToolStripMenuItem})
        Me.ViewMenu.Text = "&View"
        Me.FullScreenToolStripMenuItem.Text = "&Full Screen"
        Me.MonitorToolStripMenuItem.Text = "&Monitor"
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TriggerToolStripMenuItem, Me.AquisitionToolStripMenuItem, Me.CursorsToolStripMenuItem, Me.ToolStripSeparator6, Me.ManageToolStripMenuItem1, Me.IdentifyT, Me.ExternalCardInfoToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        Me.TriggerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceToolStripMenuItem, Me.EdgeToolStripMenuItem, Me.ModeToolStripMenuItem, Me.PositionToolStripMenuItem})
        Me.TriggerToolStripMenuItem.Text = "&Trigger"
        Me.SourceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Channel1ToolStripMenuItem, Me.ExternalToolStripMenuItem, Me.Channel2ToolStripMenuItem})
        Me.SourceToolStripMenuItem.Text = "&Source"
        Me.Channel1ToolStripMenuItem.Text = "Channel 1"
        Me.ExternalToolStripMenuItem.Text = "External"
        Me.Channel2ToolStripMenuItem.Text = "Channel 2"
        Me.EdgeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RiseToolStripMenuItem, Me.FallToolStripMenuItem})
        Me.EdgeToolStripMenuItem.Text = "&Edge"
        Me.RiseToolStripMenuItem.Text = "Rise"
        Me.FallToolStripMenuItem.Text = "Fall"
        Me.ModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutomaticToolStripMenuItem, Me.ManualToolStripMenuItem})
        Me.ModeToolStripMenuItem.Text = "&Mode"
        Me.AutomaticToolStripMenuItem.Text = "Automatic"
        Me.ManualToolStripMenuItem.Text = "Manual"
        Me.PositionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4})
        Me.PositionToolStripMenuItem.Text = "&Position"
        Me.ToolStripMenuItem2.Text = "ToolStripMenuItem2"
        Me.ToolStripMenuItem3.Text = "ToolStripMenuItem3"
        Me.ToolStripMenuItem4.Text = "ToolStripMenuItem4"
        Me.AquisitionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContinuousToolStripMenuItem, Me.StoppedToolStripMenuItem, Me.SingleShotToolStripMenuItem})
        Me.AquisitionToolStripMenuItem.Text = "&Aquisition"
        Me.ContinuousToolStripMenuItem.Text = "Continuous"
        Me.StoppedToolStripMenuItem.Text = "Stopped"
        Me.SingleShotToolStripMenuItem.Text = "Single Shot"
        Me.CursorsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HorizontalToolStripMenuItem, Me.VerticalToolStripMenuItem, Me.BothToolStripMenuItem, Me.NoneToolStripMenuItem})
        Me.CursorsToolStripMenuItem.Text = "&Cursors"
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        Me.BothToolStripMenuItem.Text = "Both"
        Me.NoneToolStripMenuItem.Text = "None"
        Me.ManageToolStripMenuItem1.Text = "Manage &Inputs..."
        Me.IdentifyT.Text = "Connection &Info..."
        Me.ExternalCardInfoToolStripMenuItem.Text = "External Card Info..."
        Me.PlugInMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.ToolStripSeparator4, Me.ManageToolStripMenuItem})
        Me.PlugInMenu.Text = "&PlugIn"
        Me.AddToolStripMenuItem.Text = "&Add..."
        Me.ManageToolStripMenuItem.Text = "&Manage..."
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.HelpManualPDFToolStripMenuItem, Me.ToolStripSeparator1, Me.CheckForUpdatesToolStripMenuItem, Me.ToolStripSeparator2, Me.AboutToolStripMenuItem})
        Me.HelpMenu.Text = "&Help"
        Me.HelpToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.HelpToolStripMenuItem1.Text = "&Help"
        Me.HelpManualPDFToolStripMenuItem.Text = "Help Manual (PDF)"
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for &Updates"
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(807, 679)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(807, 703)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MenuStrip1)
        '
        'SplitContainer1: Panel1 takes the widget library in edit mode, Panel2 the tabs
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1Collapsed = True
        Me.SplitContainer1.Panel1MinSize = 0
        Me.SplitContainer1.Panel2.Controls.Add(Me.psTabs)
        Me.SplitContainer1.Size = New System.Drawing.Size(807, 679)
        Me.SplitContainer1.TabIndex = 0
        '
        'psTabs
        '
        Me.psTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.psTabs.Location = New System.Drawing.Point(0, 0)
        Me.psTabs.Name = "psTabs"
        Me.psTabs.SelectedIndex = 0
        Me.psTabs.ShowToolTips = True
        Me.psTabs.Size = New System.Drawing.Size(807, 679)
        Me.psTabs.TabIndex = 0
        '
        'propscope
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(807, 703)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "propscope"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "propscope"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        ' Other names the code uses for these controls.
        tabs = psTabs : app_tabs = psTabs : split = SplitContainer1 : ToolStripStatusTime = Hover
        ckLE = Channel1ToolStripMenuItem : ckturns = ExternalToolStripMenuItem : ckfull = Channel2ToolStripMenuItem
        ckMT = AutomaticToolStripMenuItem : ckTT = ManualToolStripMenuItem
        ckcontinue = RiseToolStripMenuItem : cksingle = FallToolStripMenuItem
        ckbat = ToolStripMenuItem2 : ckpow = ToolStripMenuItem3 : ckxy = ToolStripMenuItem4 : propxy = ckxy
        ckInternal = ContinuousToolStripMenuItem : ckEnabled = StoppedToolStripMenuItem : ckOff = SingleShotToolStripMenuItem
        ckCsr = HorizontalToolStripMenuItem : ckCsr1 = VerticalToolStripMenuItem : ckCsr2 = BothToolStripMenuItem : ckFreer1 = NoneToolStripMenuItem
        ' The menu items' handlers in propscope.3.vb carry no Handles clause; they are hooked here.
        AddHandler RestartToolStripMenuItem.Click, AddressOf startfresh_click
        AddHandler LoadFirmwareToolStripMenuItem.Click, AddressOf Menuloadfw_Click
        AddHandler ConnectM.Click, AddressOf Menuconnect_Click
        AddHandler StopM.Click, AddressOf Menudisconnect_Click
        AddHandler SaveItem.Click, AddressOf Savebmp_Click
        AddHandler OpenItem.Click, Sub() fileio.doOpen()
        AddHandler OpenItem.Click, Sub() Tabchange(Nothing, Nothing)
        AddHandler StreamToolStripMenuItem.Click, AddressOf stream_Click
        AddHandler PrintToolStripMenuItem.Click, AddressOf Menuprint_Click
        AddHandler ExitToolStripMenuItem.Click, AddressOf exitprop_Click
        AddHandler CopyToolStripMenuItem.Click, AddressOf CopyToClipboard_Click
        AddHandler CopyDataToolStripMenuItem.Click, AddressOf CopyTextToClipboard_Click
        AddHandler FullScreenToolStripMenuItem.Click, AddressOf UseFullScreen_Click
        AddHandler MonitorToolStripMenuItem.Click, AddressOf preferences_connsettings
        AddHandler ManageToolStripMenuItem1.Click, AddressOf ManageInputsToolStripMenuItem_Click
        AddHandler IdentifyT.Click, AddressOf connect_connect
        AddHandler AddToolStripMenuItem.Click, AddressOf pluginsd_Click
        AddHandler ManageToolStripMenuItem.Click, AddressOf pluginshe_Click
        AddHandler HelpToolStripMenuItem1.Click, AddressOf helphelp_Click
        AddHandler CheckForUpdatesToolStripMenuItem.Click, AddressOf Doonline
        AddHandler AboutToolStripMenuItem.Click, AddressOf helpabout_Click
        For Each m As ToolStripMenuItem In New ToolStripMenuItem() {ckLE, ckturns, ckfull}
            AddHandler m.Click, AddressOf ckB2s_CheckedChanged
        Next
        For Each m As ToolStripMenuItem In New ToolStripMenuItem() {ckbat, ckpow, ckxy}
            AddHandler m.Click, AddressOf ckD2s_CheckedChanged
        Next
        For Each m As ToolStripMenuItem In New ToolStripMenuItem() {ckcontinue, cksingle}
            AddHandler m.Click, AddressOf ckF2s_CheckedChanged
        Next
        For Each m As ToolStripMenuItem In New ToolStripMenuItem() {ckMT, ckTT}
            AddHandler m.Click, AddressOf ckG2s_CheckedChanged
        Next
        For Each m As ToolStripMenuItem In New ToolStripMenuItem() {ckInternal, ckEnabled, ckOff}
            AddHandler m.Click, AddressOf ckH2s_CheckedChanged
        Next
        For Each m As ToolStripMenuItem In New ToolStripMenuItem() {ckCsr, ckCsr1, ckCsr2, ckFreer1}
            AddHandler m.Click, AddressOf ckI2s_CheckedChanged
        Next
    End Sub
    ''' <summary>
    ''' Plugins.addmenu lists the plug-ins in this menu after its first three items.
    ''' </summary>
    Friend ReadOnly Property pluginsMenuItem As System.Windows.Forms.ToolStripMenuItem
        Get
            ' The first three drop-down entries set in InitializeComponent are Add...,
            ' ToolStripSeparator4 and Manage..., so listed plug-ins appear after Manage.
            Return PlugInMenu
        End Get
    End Property
    ''' <summary>
    ''' Both names point to the single psTabs object and are assigned at the end of
    ''' InitializeComponent. Before that they are Nothing, and pointing one at another object would
    ''' leave the other unchanged.
    ''' </summary>
    Friend tabs, app_tabs As activetabs
    Friend split As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Holds the Hover timer, so starting, stopping or changing the interval through either name
    ''' acts on one and the same timer.
    ''' </summary>
    Friend ToolStripStatusTime As System.Windows.Forms.Timer
    ''' <summary>
    ''' Each trigger group shares a single Click handler: ckLE, ckturns and ckfull use
    ''' ckB2s_CheckedChanged; ckbat, ckpow and ckxy use ckD2s_CheckedChanged; ckcontinue and
    ''' cksingle use ckF2s_CheckedChanged; ckMT and ckTT use ckG2s_CheckedChanged. Each handler must
    ''' tell the items apart by sender. CheckOnClick is not set, so a click does not toggle Checked
    ''' by itself.
    ''' </summary>
    Friend ckLE, ckturns, ckfull, ckMT, ckTT, ckcontinue, cksingle, ckbat, ckpow, ckxy, propxy As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ckInternal, ckEnabled and ckOff are the three Aquisition items and share
    ''' ckH2s_CheckedChanged. The four Cursors items ckCsr, ckCsr1, ckCsr2 and ckFreer1 share
    ''' ckI2s_CheckedChanged.
    ''' </summary>
    Friend ckInternal, ckEnabled, ckOff, ckCsr, ckCsr1, ckCsr2, ckFreer1 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Loads the scope firmware (fn, the setup image under appdir) into the Propeller and links
    ''' to it under the progress dialog, whose end hands the result to the linker (linkdone takes
    ''' the scope's cfg); 1 when the link succeeded.
    ''' </summary>
    Function loadfw() As Integer
        ' The form's fn is copied across before ProgressD.run starts, because the load takes place
        ' inside that call.
        d.fn = fn
        ' r starts at 0, so if the callback never fires, loadfw returns 0.
        Dim r As Integer
        ' The lambda writes the value it is given into r through its closure. loadfw reads r as
        ' soon as run returns, so it returns only a value delivered before run returns.
        ProgressD.run(md, "Loading ...", 30000, AddressOf linkG.loadprop, String.Empty, Sub(ByRef v As Integer) r = v)
        Return r
    End Function

    ''' <summary>
    ''' The two names are joined with a comma and a space, so "scope" and "COM3" give "scope, COM3".
    ''' If d.portd is Nothing, the member access throws a NullReferenceException.
    ''' </summary>
    Public Function geth() As String Implements vpwidget.mform.geth
        Return d.name + ", " + d.portd.name
    End Function

End Class
