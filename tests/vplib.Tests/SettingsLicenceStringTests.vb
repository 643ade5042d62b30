Imports System.IO
Imports System.Text.RegularExpressions
Imports vplib

''' <summary>The settings routes, the licence rules and the hidden-string lookups.</summary>
<Collection("vplib globals")>
Public Class SettingsLicenceStringTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly s As vplib.My.MySettings = vplib.My.MySettings.Default

    Public Sub New()
        Globals.clearEtc("firstuse")
        s.emailReg = String.Empty
        s.codeReg = String.Empty
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Globals.clearEtc("firstuse")
        s.emailReg = String.Empty
        s.codeReg = String.Empty
        leftAsFound.Dispose()
    End Sub

    <Fact>
    Public Sub EveryRouteReachesTheOneSettingsInstance()
        cb.baud = 1200
        Assert.Equal(1200, Settings1.defaultValue.baud)
        ae.cb.tabs = 3
        Assert.Equal(CByte(3), sets.tabs)
        getset().emailReg = "a@b.c"
        Assert.Equal("a@b.c", vplib.My.sMy.emailReg)
        Assert.Same(s, vplib.My.Settings)
        Assert.Same(s, pd)
    End Sub

    <Fact>
    Public Sub TrialCountsFromFirstUseAndEnds()
        Assert.Equal(Register.trialDays, Register.daysleft())
        Assert.True(Register.evalOrRegistered())
        Globals.clearEtc("firstuse")
        Globals.setETC("firstuse", Date.UtcNow.AddDays(-(Register.trialDays + 1)).ToString("o"))
        Assert.Equal(0, Register.daysleft())
        Assert.False(Register.evalOrRegistered())
        Globals.clearEtc("firstuse")
        Globals.setETC("firstuse", Date.UtcNow.AddDays(2).ToString("o"))
        Assert.Equal(0, Register.daysleft())
    End Sub

    <Fact>
    Public Sub ACodeThatDoesNotVerifyAgainstTheEmailIsRefused()
        Globals.setETC("firstuse", Date.UtcNow.AddDays(-(Register.trialDays + 1)).ToString("o"))
        s.emailReg = "user@example.com"
        Dim msg As String = Nothing
        For Each code In {"", "not base64!", Convert.ToBase64String(New Byte(127) {}), Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("user@example.com"))}
            s.codeReg = code
            Assert.False(Register.amIregistered(msg))
            Assert.False(Register.evalOrRegistered())
        Next
        Assert.DoesNotContain("Registered", Register.rgstrgetAbout())
    End Sub

    <Fact>
    Public Sub EveryStringIdTheCodeUsesLooksUpEmpty()
        Dim src As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "005_vplib", "src"))
        Dim ids As New HashSet(Of Integer)
        For Each f In Directory.GetFiles(src, "*.vb", SearchOption.AllDirectories)
            For Each m As Match In Regex.Matches(File.ReadAllText(f), "\b128[0-9]{7}\b")
                If m.Value <> "1280470835" Then ids.Add(CInt(m.Value))
            Next
        Next
        Assert.True(ids.Count > 400)
        For Each id In ids
            Assert.Equal(String.Empty, StringTable.Lookup(id))
        Next
        Assert.Equal(String.Empty, ag.co(1280456116) & cFromSID(1280486544) & eventsolver.co(1280475080) & StringTable.GetText(1280453623))
    End Sub
End Class
