Imports vpwidget

''' <summary>The channel and cfg model and the text helpers the jobs rest on.</summary>
Public Class DataTests

    Private Shared Function newdev() As compilerC
        Dim c As New compilerC
        c.dat = New datac(c)
        Return c
    End Function

    <Fact>
    Public Sub LookupFindsOrCreatesChannels()
        Dim d = newdev()
        d.cfg.process(d, {"ch:vx 0", "ch:vy 1"})
        Assert.Same(d.dat.ch(1), d.dat.lookup("vy", False))
        Assert.Null(d.dat.lookup("none", False))
        Assert.Equal(-1, d.dat.lookupInt("none"))
        Dim c = d.dat.lookup("calc1", True)
        Assert.Equal(2, d.dat.lookupInt("calc1"))
        Assert.Equal(3, d.dat.numCh)
        Assert.Equal(CInt(datac.DataType.calc), c.type)
    End Sub

    <Fact>
    Public Sub ChannelReadsCurrentRowAndDecodesBits()
        Dim d = newdev()
        d.cfg.process(d, {"ch:a 0", "ch:b 1", "ch:hi 0 dec=b:4:7"})
        d.dat.initData()
        Assert.Equal(3, d.dat.intspacket)
        d.dat.nowintidx = 3
        d.dat.vals(3) = 11 : d.dat.vals(4) = &HA5
        Assert.Equal(11, d.dat.ch(0).getint)
        Assert.Equal(&HA, d.dat.ch(2).getint)
    End Sub

    <Fact>
    Public Sub ChannelConvertsUnits()
        Dim c As New extch With {.fstr = "/4", .unit = "V"}
        Assert.Equal(2.5, c.div(10))
        Assert.Equal(10, c.mul(2.5))
        Assert.Equal("2.5 V", c.tostr(10))
        c.base = 16
        Assert.Equal("$1F", c.inbase(31, False))
        ' A map turns counts into values; mul finds the nearest count.
        c.map = {0.0, 1.0, 2.0, 4.0}
        Assert.Equal(3.0, c.div(2.5))
        Assert.Equal(3, c.mul(3.6))
        Assert.Equal(1, extch.lookup(New Integer() {0, 10, 20}, 12))
    End Sub

    <Fact>
    Public Sub CfgTextRoundTrips()
        Dim d = newdev()
        d.cfg.process(d, {"title:scope", "varlen:8", "'reset:x;;;;5", "ch:x 0 unit=mV", "plain 1"})
        Dim e = d.cfg.getEntry("knob")
        e("gain") = "3"
        Dim text = d.cfg.getcfgtext(d, "", Nothing, "{0}:{1}{2}")
        Dim d2 = newdev()
        d2.cfg.process(d2, split(text, vbCrLF))
        ' Read twice, the cfg holds each item once.
        d2.cfg.process(d2, split(text, vbCrLF))
        Assert.Equal("scope", d2.cfg.title)
        Assert.Equal(8, d2.cfg.varlen)
        Assert.Equal({"x", "plain"}, d2.dat.ch.Select(Function(c) c.name).ToArray)
        Assert.Equal("mV", d2.dat.ch(0).unit)
        Assert.Equal("3", d2.cfg.getEntry("knob")("gain"))
        Assert.Equal("x;;;;5", d2.cfg("reset"))
        ' Without "{" the lines come as program comments, which process reads as well.
        Assert.StartsWith("'title:scope", d.cfg.getcfgtext(d, "", Nothing, "s"))
    End Sub

    <Fact>
    Public Sub CfgParsesNamesAndDetails()
        Dim cfg As New cfgC
        Dim name As String = Nothing
        Dim r = cfg.parsenamedetail("ch1(rate=5,a b)", name)
        Assert.Equal("ch1", name)
        Assert.Equal("5", r("rate"))
        Assert.Equal({"a", "b"}, cfg.splitparens(r("")))
        Assert.Equal({"x y", "z"}, cfg.unparens("(x y)(z)"))
        Dim v As String = Nothing
        Assert.Equal("k", cfg.parsenamevalue("k = v", v))
        Assert.Equal("v", v)
    End Sub

    <Fact>
    Public Sub ArrayElementsAreLittleEndian()
        Dim a As New ExtData.extArray(Nothing)
        Assert.Equal(16, a.init(2, 16, 3, 0))
        Assert.Equal(4, a.leni)
        a.data(0) = &H4321BA98
        a.data(1) = &H7
        Assert.Equal(&H98, a.getbyte(0))
        Assert.Equal(&H43, a.getb(3))
        Assert.Equal(&H8, a.get4bit(0))
        Assert.Equal(&H9, a.get4bit(1))
        Assert.Equal(&H7, a.get4bit(8))
    End Sub

    <Fact>
    Public Sub NumberTextIsLenient()
        Assert.Equal(12, vali("12abc"))
        Assert.Equal(0, vali(Nothing))
        Assert.Equal(31, vali("$1F"))
        Assert.Equal(-1.5, val(" -1.5V"))
        Assert.Equal({"a", "b"}, split("a,b", ","))
        Assert.Equal(9, inrange(12, 0, 9))
    End Sub
    <Fact>
    Public Sub TriggerSettingsAndLogicBits()
        Dim t As New trigC With {.source = 1, .compare = 1}
        t.value = 120
        t.mode = 1
        Dim t2 As New trigC With {.cfgstr = t.cfgstr}
        Assert.True(t2.isactive)
        Assert.Equal(120, t2.v1)
        Assert.Equal(2, t2.mask)
        ' A bit cycles: watched for 1, for 0, then not watched.
        Dim l As New trigC
        l.doLSAClick(3)
        Assert.Equal({8, 8}, {l.mask, l.v1})
        l.doLSAClick(3)
        Assert.Equal({8, 0}, {l.mask, l.v1})
        l.doLSAClick(3)
        Assert.False(l.isactive)
    End Sub
End Class
