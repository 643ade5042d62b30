' Defines the main window: a Form implementing vpwidget.mform that holds the window's WithEvents
' controls (menus, the vpTabs tab control, status strip, timers, split containers and table
' layouts) plus read-only properties that return some of those same controls under other names.
' The constructor runs InitializeComponent first, hides the plug-in menu, passes every top-level
' menu item with a new 10-point font to domenui, then hands the form to addparallaxhelp and
' SetupHelp. Dispose releases the components container before the base form. The activetabs
' subclass adds a public Active flag, and mainTabs casts vpTabs to it, so vpTabs must be created
' as an activetabs instance.
Imports System.Threading
Imports System.Net.Sockets
Imports System.CodeDom.Compiler
Imports Microsoft.CSharp
Imports System.Security.Cryptography
Imports System.IO.Ports

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class m1
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform
    ''' <summary>
    ''' Container released by Dispose only when disposing is True; Dispose checks it for Nothing, so
    ''' it may stay unset.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents means any Handles clause on these fields follows whatever control the field
    ''' holds, so assigning a new control moves the handlers to it and unhooks the old one.
    ''' </summary>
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
    Friend WithEvents RLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HelpStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HelpL As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Hover As System.Windows.Forms.Timer
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    ''' <summary>
    ''' Also reached as RefreshT, which reads this field on each call, so starting or stopping
    ''' through either name acts on the same timer.
    ''' </summary>
    Friend WithEvents UpdateFrame As System.Windows.Forms.Timer
    Friend WithEvents iList As System.Windows.Forms.ImageList
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    ''' <summary>
    ''' Its label ToolStripStatusLabel3 is also reached as statusbar, so text written through either
    ''' name shows in one place.
    ''' </summary>
    Friend WithEvents strip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CstatusL As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WizardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveCurrentDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StreamToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProgramPreferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FullScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DesignerModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Hidden by the constructor right after InitializeComponent; the code also reaches it as
    ''' pluginsMenuItem.
    ''' </summary>
    Friend WithEvents PlugInMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IdentifyT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadRam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadEEPROM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisconnectM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugMnu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Also reached as mLicInfo1, so renaming or replacing this field changes what that property
    ''' returns.
    ''' </summary>
    Friend WithEvents RegisterProductToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Must hold an activetabs instance, because mainTabs casts it and would throw
    ''' InvalidCastException for a plain TabControl.
    ''' </summary>
    Friend WithEvents vpTabs As System.Windows.Forms.TabControl
    Friend WithEvents SetCOMPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResourcesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents runRam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents runEEPROM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartDebugM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PauseM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StopM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StepIntoM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepOverM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepOutM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NextSearchResultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreviousSearchResultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewInstrumentedCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewCodeWithDebugSupportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Also reached as recentmenu; both names give the same menu item object.
    ''' </summary>
    Friend WithEvents RecentFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompileWithViewPortSupportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenTemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' The names the code uses for controls declared above: mainTabs, tabcontrol1, TabControl2 and
    ''' gtabs are all vpTabs (page 0 holds the allW of the IDE tab), statusbar is the strip's first
    ''' label, pluginsMenuItem the PlugIn menu, recentmenu the Recent Files menu, mLicInfo1 the
    ''' licence item of the Help menu and RefreshT the UpdateFrame timer.
    ''' </summary>
    Friend ReadOnly Property mainTabs As activetabs
        Get
            ' CType on a reference type is a downcast: it returns Nothing if vpTabs is Nothing and
            ' throws InvalidCastException if vpTabs is not an activetabs.
            Return CType(vpTabs, activetabs)
        End Get
    End Property
    ''' <summary>
    ''' No cast here, so this works even when vpTabs is a plain TabControl; it returns the same
    ''' object as vpTabs, so tab changes made through it show under every alias.
    ''' </summary>
    Friend ReadOnly Property tabcontrol1 As System.Windows.Forms.TabControl
        Get
            Return vpTabs
        End Get
    End Property
    ''' <summary>
    ''' Same object as tabcontrol1 and vpTabs; the property has no setter, so pointing it at another
    ''' control means assigning vpTabs itself.
    ''' </summary>
    Friend ReadOnly Property TabControl2 As System.Windows.Forms.TabControl
        Get
            Return vpTabs
        End Get
    End Property
    ''' <summary>
    ''' Reads the field on every call, so if ToolStripStatusLabel3 is replaced this property returns
    ''' the new label.
    ''' </summary>
    Friend ReadOnly Property statusbar As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return ToolStripStatusLabel3
        End Get
    End Property
    ''' <summary>
    ''' Returns the menu item even while the constructor keeps it hidden, so callers can add items
    ''' to it or show it again.
    ''' </summary>
    Friend ReadOnly Property pluginsMenuItem As System.Windows.Forms.ToolStripMenuItem
        Get
            Return PlugInMenu
        End Get
    End Property
    ''' <summary>
    ''' Returns the RecentFiles item itself, so items added to its drop-down through this name
    ''' appear in that menu.
    ''' </summary>
    Friend ReadOnly Property recentmenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return RecentFiles
        End Get
    End Property
    ''' <summary>
    ''' Read-only; changing which item is meant requires assigning RegisterProductToolStripMenuItem
    ''' itself.
    ''' </summary>
    Friend ReadOnly Property mLicInfo1 As System.Windows.Forms.ToolStripMenuItem
        Get
            Return RegisterProductToolStripMenuItem
        End Get
    End Property
    ''' <summary>
    ''' Any Tick handler bound to UpdateFrame also runs when the timer is started through this name.
    ''' </summary>
    Friend ReadOnly Property RefreshT As System.Windows.Forms.Timer
        Get
            Return UpdateFrame
        End Get
    End Property

    ''' <summary>
    ''' The order matters: the fields read below must be assigned by InitializeComponent first, or
    ''' the MenuStrip1 loop would throw NullReferenceException.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Hiding the item leaves it in MenuStrip1.Items, so the loop below still passes it to
        ' domenui.
        PlugInMenu.Visible = False

        ' DirectCast throws InvalidCastException if any top-level item of MenuStrip1 is not a
        ' ToolStripMenuItem (for example a separator or text box), so only menu items may sit at
        ' the top level.
        Dim toolStrip As ToolStripItem
        For Each toolStrip In MenuStrip1.Items
            ' A separate Font is built for every item, 10 points in size, with the family name
            ' taken from StringTable under a fixed key.
            vpwidget.globals.extd.domenui(DirectCast(toolStrip, ToolStripMenuItem), New Font(StringTable.GetText(1280453623), 10.0F))
        Next

        ' Runs after the menu loop, so both help calls see the menus already passed to domenui.
        vpwidget.globals.extd.addparallaxhelp(Me)
        SetupHelp(Me)
    End Sub

    ''' <summary>
    ''' The debugger steps over this method instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when the call comes from the finalizer; then the managed container is
        ' left alone, and a Nothing container is skipped.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base form always releases its own resources, including its
        ' child controls.
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>
''' The main window's tab control. Active is True while its window is the active one (set by the
''' Activated and Deactivate handlers of m1 and propscope).
''' </summary>
Public Class activetabs
    Inherits System.Windows.Forms.TabControl
    ''' <summary>
    ''' Plain field with no change event: it starts False, and readers must check its current value
    ''' rather than wait to be notified.
    ''' </summary>
    Public Active As Boolean
End Class
