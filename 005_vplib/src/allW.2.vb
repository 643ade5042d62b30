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
    ''' Saves the current file and builds it for the device through the link: build loads it into
    ''' RAM and runs it (connecting for live values unless noVP), upload writes it to EEPROM
    ''' (connecting after it unless noVP), eep writes the image file next to the source, or loads
    ''' it into EEPROM when toEEPROM. debug builds with debugger support. The link clears the flags
    ''' again when it is done.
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
                ' The image goes next to the source, in place of the last one.
                If Not toEEPROM Then
                    d.rslt = IO.Path.ChangeExtension(d.fn, ".binary")
                    If d.rslt <> d.fn AndAlso IO.File.Exists(d.rslt) Then IO.File.Delete(d.rslt)
                End If
            Case Else
                d.how = compilerC.doS.connect
        End Select
        ProgressD.run(mf, "Building ...", 30000, AddressOf linkG.link, String.Empty,
            Sub(ByRef res As Integer) built(res, how = compilerC.doS.upload AndAlso Not noVP))
    End Sub

    ''' <summary>A failed build shows its error at its line; an EEPROM load to run connects once the image is in.</summary>
    Private Sub built(ByVal res As Integer, ByVal connect As Boolean)
        If res = 1 Then
            If connect Then extd.connectProp(False)
        ElseIf d.lresult.Compile.Error > String.Empty Then
            linktofindcompilebug(2)
        End If
    End Sub
End Class
