Imports vpwidget

Partial Public Class allW
    ''' <summary>
    ''' The editor's tab control (tabs and tab are both used for it).
    ''' </summary>
    Public ReadOnly Property tabs() As TabControl
        Get
            Return editTabs
        End Get
    End Property

    Public ReadOnly Property tab() As TabControl
        Get
            Return editTabs
        End Get
    End Property

    ''' <summary>
    ''' Saves the current file and builds it for the device through the link: build loads it and
    ''' runs it (connecting for live values unless noVP), upload writes it to EEPROM, eep writes
    ''' the image file, or loads it into EEPROM when toEEPROM. debug builds with debugger support.
    ''' The link clears the flags again when it is done.
    ''' </summary>
    Public Sub docompileplus(ByVal how As compilerC.doS, ByVal debug As Boolean, ByVal noVP As Boolean, ByVal toEEPROM As Boolean)
        If Not mEditor.mdata.unchanged AndAlso Not mEditor.save(False) Then Return
        d.fn = mEditor.mdata.fn
        d.rslt = String.Empty
        d.wDBg = debug
        d.noVP = noVP
        d.toEEPROM = toEEPROM Or how = compilerC.doS.upload
        Select Case how
            Case compilerC.doS.build
                d.how = If(noVP, compilerC.doS.connect, compilerC.doS.loadcfg)
            Case compilerC.doS.eep
                d.how = If(toEEPROM, compilerC.doS.connect, compilerC.doS.img2file)
            Case Else
                d.how = compilerC.doS.connect
        End Select
        ProgressD.run(mf, "Building ...", 30000, AddressOf linkG.link, String.Empty, Nothing)
    End Sub
End Class
