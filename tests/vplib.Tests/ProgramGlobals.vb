Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports vplib
Imports vpwidget

''' <summary>
''' The program's shared windows and panels around one test. On creation a window left disposed by
''' an earlier test is dropped and the editor and side panels it took with it are made anew, as the
''' program's module makes them; on Dispose the test's are put back as found (again made anew if the
''' test's windows took them) and the program is left not running, so no dialog waits for a user.
''' </summary>
Friend NotInheritable Class ProgramGlobals
    Implements IDisposable

    Private ReadOnly _mf As Form = live(mf), _md As Control = live(md), _dialogC As Control = live(dialogC)
    Private ReadOnly _mfvp As m1 = live(mfvp), _mpscope As propscope = live(mpscope)
    Private ReadOnly _gtabs As TabControl = live(gtabs), _gr As UserControl = live(gr), _vlib As Widget_Library = live(vlib)
    Private ReadOnly _widgets As wc = widgets, _linkG As linkerc = linkG, _stream As StreamC = live(stream)
    ' A start of the program leaves its redraw thread here; a close before the next start's is made looks at it.
    Private ReadOnly _redrawThread As Threading.Thread = redrawThread
    ' The program's module a starts once extd is set, as in the program; before that it is left alone
    ' (its fields are touched only in the methods below, as the runtime may start it on compiling them).
    Private ReadOnly started As Boolean = extd IsNot Nothing
    Private _mdbg As allW, _adb As Debugger2, _mEditor As Editor, _mfiles As filesP, _mobjects As objectsP

    Public Sub New()
        ' Mono shows help files with this program; one that shows nothing leaves no message box.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", "true")
        ready()
        If started Then keepPanels()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub keepPanels()
        _mdbg = mdbg : _adb = adb : _mEditor = mEditor : _mfiles = mfiles : _mobjects = mobjects
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub restorePanels()
        mdbg = _mdbg : adb = _adb : mEditor = _mEditor : mfiles = _mfiles : mobjects = _mobjects
    End Sub

    Private Shared Function live(Of T As Control)(ByVal c As T) As T
        Return If(c Is Nothing OrElse c.IsDisposed, Nothing, c)
    End Function

    Private Shared Sub ready()
        mf = live(mf) : md = live(md) : dialogC = live(dialogC) : mfvp = live(mfvp)
        mpscope = live(mpscope) : gtabs = live(gtabs) : gr = live(gr) : vlib = live(vlib) : stream = live(stream)
        If extd IsNot Nothing Then readyPanels()
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Shared Sub readyPanels()
        mdbg = live(mdbg)
        If mEditor.IsDisposed Then mEditor = New Editor
        If mfiles.IsDisposed Then mfiles = New filesP
        If mobjects.IsDisposed Then mobjects = New objectsP
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If extd IsNot Nothing Then extd.running = False
        mf = _mf : md = _md : dialogC = _dialogC : mfvp = _mfvp : mpscope = _mpscope
        gtabs = _gtabs : gr = _gr : vlib = _vlib : widgets = _widgets : linkG = _linkG : stream = _stream
        redrawThread = _redrawThread
        If started Then restorePanels()
        ready()
    End Sub
End Class
