' Names the code uses for menu commands, file types, texts and keys.

''' <summary>
''' Menu commands of the IDE workspace (allW.doMenu, whose callers pass these or the menu item's
''' text), the keys of its layout setting, and where its layout file is.
''' </summary>
Public NotInheritable Class req
    Public Const _filenew As String = "New", _fileopen As String = "Open", _filesave As String = "Save", _filesaveas As String = "Save As"
    Public Const _fileprint As String = "Print", _filetemplate As String = "Open Template"
    Public Const _fileexit As String = "Close", _fileclosefile As String = "Close File", _filecloseproject As String = "Close Project"
    ' A PropGCC project file.
    Public Const _gcc As String = ".side"
    ' Saved pane sizes: "loc=percent" items joined by ";".
    Public Const _layoutitem As String = "{0}={1}", _layoutsep As String = ";", _layoutreg As String = "^(.+)=(-?\d+)$"
    ' Key of the workspace in extd.obj, its folder under plugindir, the layout file in it, the
    ' layout's root tag and the location path of the root pane.
    Public Const _extdui As String = "PlaybackActions", _embeddxml As String = "allwindow.xml", _allwindowxml As String = "allwindow", _value As String = "l"
End Class

''' <summary>
''' Trace and error texts of the IDE workspace.
''' </summary>
Public NotInheritable Class frmtxt
    Public Const _dbc4 As String = "menu command failed: ", _dbc5 As String = "close tab: ", _dbc6 As String = "close tab"
    Public Const _dbc7 As String = "close tab done", _dbc8 As String = "stopped", _dbc9 As String = "running"
    Public Const _dbcc As String = "workspace layout", _dbcd As String = "tab removed", _dbce As String = "remove tab: "
End Class

''' <summary>
''' The logic analyzer's widget type, name and description, its cursor text (time, channel,
''' value), time format, and state texts in the order of its state index.
''' </summary>
Public NotInheritable Class comstr
    Public Const LogicScope As String = "lsaV", logicana As String = "Logic analyzer", analyzer As String = "Logic analyzer"
    Public Const biasstring As String = "{0} {1}={2}", unitSymbols As String = "{0:0.###}{1}s"
    Public Const failed As String = "failed", ready As String = "ready", triggered As String = "triggered", waiting As String = "waiting", stopped As String = "stopped"
End Class

''' <summary>
''' File types of a plug-in archive: the definition entry, and the installed copy and its help
''' beside it (both named from the definition file, whose dot they follow).
''' </summary>
Public NotInheritable Class sf
    Public Const cdf As String = ".cdf", vplug As String = "vplug", chm As String = "chm"
End Class

''' <summary>
''' Extension of a plug-in archive.
''' </summary>
Public NotInheritable Class Config
    Public Const extension As String = "vpnxt"
End Class

''' <summary>
''' The IDE workspace (allW) is kept in extd.obj under this key.
''' </summary>
Public NotInheritable Class PlaybackActions
    Public Const typeObj As String = req._extdui
End Class

Namespace strings
    Public NotInheritable Class strings
        ''' <summary>
        ''' Number format with its SI prefix and no unit.
        ''' </summary>
        Public Const nolbl As String = "{0:0.###}{1}"
    End Class
End Namespace

''' <summary>
''' Value of the external trigger input.
''' </summary>
Public NotInheritable Class Trigger
    Public Shared extval As Integer
End Class

Public Module Pages
    ''' <summary>
    ''' Page of the web site (extd.weburl) where the program is bought.
    ''' </summary>
    Public Const htm_host As String = "buy"
End Module

''' <summary>
''' The edition (extd.mode) that shows its registration in About.
''' </summary>
Public Enum EMode
    Pro = 2
End Enum

''' <summary>
''' Kinds of channel (extch.type) that a data file fills: device variables and scope frame data.
''' </summary>
Public Enum ChanType
    inden = vpwidget.datac.DataType.inden
    qs = vpwidget.datac.DataType.qs
End Enum

''' <summary>
''' Titles of extd.msg boxes.
''' </summary>
Public NotInheritable Class msgIcon
    Public Const [error] As String = "Error"
End Class

''' <summary>
''' A message box over the main window.
''' </summary>
Public NotInheritable Class MessageBox2
    Public Shared Sub Show(ByVal text As String)
        MessageBox.Show(mf, text)
    End Sub
End Class
