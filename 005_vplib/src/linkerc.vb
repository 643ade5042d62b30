' Drives one link operation chosen by the caller in d.how. link resets the connection state, saves
' the current port and the noswitchview flag, and registers linkdone as the progress callback. It
' then calls dolink, which compiles and opens ports as the operation needs. connectport tries
' candidate ports in turn, retrying each image load and connect once. linkdone runs processCfg for
' connectlv and loadcfg. processCfg clears buffers, applies the card's cfg to widgets and graphs
' and may switch views. On failure linkdone puts the saved port back.
Imports vpwidget

Public Class linkerc
  ''' <summary>
  ''' Copy of noswitchview, taken because link clears the flag before linkdone reads it.
  ''' </summary>
  Private nos As Boolean
  ''' <summary>
  ''' Port in use when link began; linkdone restores it on failure and compares against it on
  ''' success.
  ''' </summary>
  Private portid As portd
  Private backup As String
  Private hbackup As String
  Private cbackup As String
  Private cfgbackup As String
  ''' <summary>
  ''' Indexed by d.how, so the entries must follow the order of the compilerC.doS values. The
  ''' list is a hidden string; one empty text per step stands behind it where it reads shorter.
  ''' </summary>
  Private st() As String = (co(1280506895) & New String(","c, [Enum].GetNames(GetType(compilerC.doS)).Length)).Split(","c)

  Public Function loadprop() As Boolean
    ' loadcfg makes dolink compile, then load the image and connect, and makes linkdone run
    ' processCfg.
    d.how = compilerC.doS.loadcfg
    Return link()
  End Function

  Public Function getversion() As Boolean
    d.how = compilerC.doS.getversion
    Return link()
  End Function

  Public Sub gotversion(ByRef res As Integer)
    If res = 1 AndAlso Not d.lresult.auto Then
      MessageBox2.Show(co(1280507030) & d.rslt)
    End If
  End Sub

  Public Function disconnect() As Boolean
    ' Errors on pause or close are swallowed, and True is returned either way.
    Try
      d.com.pause()
      d.com.Close()
      Return True
    Catch
      Return True
    End Try
  End Function

  Public Function pause() As Boolean
    Try
      ' Toggles: 0 becomes 1 and any other value becomes 0.
      extd.paused = If(extd.paused = 0, 1, 0)
      Return True
    Catch
    End Try
  End Function

  Public Function link() As Boolean
    portid = d.portd
    extd.draw = False
    With d
      .lresult.init
      extd.stresult = 0
      .livevalues = False
      .actualbaud = 0
      .com.Close()
    End With
    ' The new link starts with no halt line until the device reports one.
    extd.here = 0
    With d.lresult
      nos = .noswitchview
      .noswitchview = False
    End With

    ProgressD.st.ongoodui = AddressOf linkdone

    cfgbackup = co(1280473364)

    Return dolink()
  End Function

  ''' <summary>
  ''' A result of 1 takes the success branch; a failed processCfg for connectlv or loadcfg turns it
  ''' into 2, so the failure branch runs.
  ''' </summary>
  Private Sub linkdone(ByRef i As Integer)
    Select Case d.how
      Case compilerC.doS.loadimg
      Case compilerC.doS.connectlv, compilerC.doS.loadcfg
        If i = 1 AndAlso Not processCfg(d,nos) Then 
          i=2
        end if
    End Select

    If i = 1 Then
      ' The port list is refreshed only if the link ended on a different port, and only when idem
      ' is set or mode isn't 2.
      If (extd.idem Or Not extd.mode = 2) And Not d.portd Is portid Then
        PortManager.updateport()
      End If
      ' Shows d.connectstr when st(d.how) equals a fixed string, otherwise that entry, a separator
      ' and d.name.
      updatestatbar(if(st(d.how) = co(1280461583),d.connectstr, st(d.how) & co(1280468884) & d.name))
      ' Only a debug build's link leaves the debugger on.
      extd.hasDebug = False
      If d.wDBg Then mdbg.startdebug()
    Else
      d.portd = portid
      updatestatbar(co(1280507023) & cfgbackup)
    End If
    ' Per-link request flags are cleared on both paths, so each link must set them again.
    extd.draw = True
    d.toEEPROM = False
    d.noVP = False
    d.wDBg = False
    d.dontShowCompileError = False
  End Sub

  ''' <summary>
  ''' Applies the cfg, then, when gr is set, rebuilds the background and scope graphs; widget errors
  ''' go into lresult and give False.
  ''' </summary>
  Private Function applycfg(ByVal md As compilerC, ByVal st() As String) As Boolean
    Try
      md.cfg.process(md, st)
      extd.finishcfg(md)
      If gr IsNot Nothing Then
        Try
          If extd.mode <> 2 Then WidgetBgnd.fromcfg()
          If extd.mode = 1 Then
            ' The scope's graphs take the channels their views name from the card's cfg, so the
            ' probe settings find the traces.
            For Each g As graphV In extd.allgraphs
              g.autoinit()
            Next
            mpscope.initverts()
          End If
        Catch ex As vpex
          md.lresult.Exception = ex
          Return False
        Catch ex As Exception
          md.lresult.config = co(1280507134) & ex.Message
          Return False
        End Try
      End If
      extd.cfgcurrent = md.com.cfg
      ' Each registered doer gets code 3 once the cfg is current.
      For Each d As ExtData.doer In extd.obj.Values
        d.dothis(3, Nothing)
      Next
    Catch ex As Exception
      md.lresult.config = co(1280507134) & ex.Message
      Return False
    End Try
    Return True
  End Function


  Public Function processCfg(ByVal md As compilerC, ByVal noswitch As Boolean) As Boolean
    Try
      md.lresult.config = co(1280507076)
      md.lresult.logm(co(1280506654))
      ' connectid -1 fails at once, and only connectid 1 clears channel arrays, sends doers code 2
      ' and applies the cfg.
      If md.lresult.connectid = -1 Then
        Return False
      End If
      If md.noconnect Then
      Else
        md.livevalues = md.haslivevalues
        ' Uses the lower of custom.maxbaud and the port's baud, so 115200 against 57600 gives
        ' 57600.
        md.actualbaud = Math.min(md.custom.maxbaud, md.portd.portbaud)


        If md.lresult.connectid = 1 Then 'new code/cfg
          For Each ch As ExtData.extArray In md.dat.array
            Try
              If not ch.data is nothing Then Array.Clear(ch.data,0, ch.data.Length)
            Catch
            End Try
          Next
          For Each d As ExtData.doer In extd.obj.Values
            d.dothis(2, Nothing)
          Next
          If extd.mode = 0 Then
            extd.firstview2()
          End If

          If Not applycfg(md, md.com.cfg) Then
            Return False
          End If
        End If

        md.com.Sendcmd(&H2, True)
      End If

      md.com.iomode = 2


      Tracer(String.Format(co(1280506742), md.dat.intspacket, md.cfg.wirePacketLen), 0)

      'reset data buffers
      Array.Clear(extd.qsdata, 0, extd.qslen \ 4)

      tracestats = True
      dosync = True
      md.com.initdata()

      md.com.Flush()

      ' Switching runs only when the caller allowed it and mode isn't 1; then mode 0 on tab 0 goes
      ' to startview with ignorecfg raised during the switch.
      If noswitch = False AndAlso extd.mode <> 1 Then
        Tracer(co(1280506709), 0)

        If extd.mode = 1 OrElse (extd.mode = 0 AndAlso gtabs.SelectedIndex = 0) Then
          extd.ignorecfg = True
          switchTo(extd.startview)
          extd.ignorecfg = False
        End If

        ' Graphs are reinitialised only if no exception was recorded; otherwise view 0 shows and
        ' stresult becomes 2.
        If md.lresult.Exception Is Nothing Then
          For Each g As graphV In extd.allgraphs
            g.autoinit()
          Next
          Tracer(co(1280506702), 0)
        Else
          switchTo(0)
          extd.stresult = 2
        End If
      ElseIf extd.mode = 1 OrElse (extd.mode = 0 AndAlso gtabs.SelectedIndex = 0) Then
        extd.ignorecfg = True
      End If
      md.lresult.config = String.Empty
      Return True
    Catch ex As Exception
      md.lresult.config = co(1280506791) & md.portd.name & co(1280506759) & ex.Message
      extd.stresult = 2
    End Try
  End Function

  ''' <summary>
  ''' Each pass builds a candidate list and tries it; the second pass refreshes the port list first,
  ''' and a third returns False.
  ''' </summary>
  Private Function connectport(ByVal dobootload As Boolean, ByVal doimg As Boolean, ByVal doconnect As Boolean) As Boolean
    Dim n As Integer
    Dim portid As portd = d.portd
    Dim ports As New List(Of portd)
    extd.paused = 0
    ' One fixed compiler name skips port handling and just loads the image and connects.
    If d.name = co(1280449412) Then
      Return d.loadimg(0) And d.com.connect
    End If
    Do
      Select Case n
        Case 1
          extd.portlist.refresh(cb().portcfg)
        Case 2
          Return False
      End Select
      n += 1

      ' For autobot, mode 1 puts ports with a given description prefix first, then all ports; in
      ' auto mode the saved port leads; otherwise only it is tried.
      If portid Is extd.autobot Then
        If extd.mode = 1 Then
          For Each p As portd In extd.portlist.list
            d.portd = p
            If d.portd.description.StartsWith(co(1280463335)) Then
              ports.Add(d.portd)
            End If
          Next
        End If
        ports.AddRange(extd.portlist.list)
      ElseIf extd.portlist.isautomode Then
        ports.AddRange(extd.portlist.list)
        If ports.Contains(portid) Then ports.Remove(portid)
        ports.Insert(0,portid)
      Else
        ports.Add(portid)
      End If

      For Each p As portd In ports
        d.portd = p
        If extd.stresult > 0 Then
          Return False
        End If
        Try
          d.com.Close()
          If d.portd.bluetooth > String.Empty Then
            ' These ports skip the reset and load with argument 1; each load or connect gets a
            ' second try before the next port.
            If Not d.com.open(d.portd) Then Continue For
            d.com.InitStream()
            If doimg AndAlso Not d.loadimg(1) AndAlso Not d.loadimg(1) Then Continue For
            If doconnect AndAlso d.canconnect AndAlso Not d.toEEPROM AndAlso Not d.com.connect AndAlso Not d.com.connect Then
              Continue For
            End If
            Return True
          Else
            If Not d.com.open(d.portd) Then Continue For
            ' Other ports may reset first when dobootload is set, and they load with argument 0.
            If dobootload AndAlso Not d.doReset() Then Continue For
            If doimg AndAlso Not d.loadimg(0) AndAlso Not d.loadimg(0) Then Continue For
            ' Connecting is skipped, yet still counts as success, when doconnect is off,
            ' canconnect is false or toEEPROM is set.
            If doconnect AndAlso d.canconnect AndAlso Not d.toEEPROM AndAlso Not d.com.connect AndAlso Not d.com.connect Then
              Continue For
            End If
            Return True
          End If
        Catch ex As Exception
          ' Any exception ends the whole search, leaving its message in lresult.build.
          d.lresult.build = ex.Message
          Return False
        End Try
      Next
    Loop
  End Function

  Private Function dolink() As Boolean
    Dim h As Boolean, b As Boolean
    Try
      ' getversion and connectlv go straight to ports; every other step may stop first, then
      ' compiles and maps d.how to a port or output action.
      Select Case d.how
        Case compilerC.doS.getversion
          b = connectport(True, False, False)
        Case compilerC.doS.connectlv
          b = connectport(False, False, True)
        Case Else
          ' A successful stop ends the link with True before any compile.
          If d.dostop Then
            If d.stopbot() Then
              Return True
            End If
          End If
          If d.compile(h) Then
            Select Case d.how
              Case compilerC.doS.loadimg
                b = True
              Case compilerC.doS.connect
                b = connectport(False, True, False)
              Case compilerC.doS.loadcfg
                b = connectport(False, True, True)
              Case compilerC.doS.getDocs
                b = d.getDocs
              Case compilerC.doS.img2string
                b = d.img2string
              Case compilerC.doS.img2file
                b = d.img2file
            End Select
          End If
      End Select
    Catch ex As Exception
      d.lresult.Exception = ex
    End Try
    ' compile sets h to request rmcompile, which runs even when a later step threw.
    If h Then d.rmcompile()
    Return b
  End Function
End Class
