imports System.Threading
imports NKH.MindSqualls.BlockAdapter
Imports vpwidget
Public Class nxtC
    Inherits compilerC
    Shared public text AS string= "Nxt"
    ''' <summary>
    ''' Path of the .rxe that compile produces; it stays unset until a compile has run, and loadimg
    ''' uploads it.
    ''' </summary>
    dim ofn as string
    ''' <summary>
    ''' gotError2 fills this from the compiler's error stream during a compile, and compile writes
    ''' it to the log after reading the output; compile clears it first.
    ''' </summary>
    dim errors as new List(Of String)
    Public Sub New
        me.ext=".nxc"
        me.id=16
    End Sub
    public overrides function getrunner as runC
        return new nxtSimC
    end function
    public overrides Function getDocs as boolean
        return false
    End Function
    public overrides function loadimg(mode as Integer) as boolean
        ProgressD.upd("Loading Program",10)
        dim cp as string=nxtident(d.portd)
        if cp=nothing then throw new pexception("No Nxt found")
        d.lresult.logm("Loading Program to: "+cp)
        ProgressD.upd("",10)
        d.lresult.found=true
        ' The third argument is the negation of toEEPROM, and the text returned by upload becomes
        ' the progress message.
        ProgressD.upd(nxt.upload(ofn,me.ftitle+".rxe",not me.toEEPROM),10)
        return true
    End Function

    public overrides function stopbot as boolean
        ProgressD.upd("Loading Program",10)
        dim cp as string=nxtident(d.portd)
        if cp=nothing then throw new pexception("No Nxt found")
        d.lresult.logm("Loading Program to: "+cp)
        ProgressD.upd("Stopping Bot",10)
        d.lresult.found=true
        ProgressD.upd(nxt.stop,10)
        return true
    End Function
    Public overrides Function compile(byRef didcom as Boolean) as Boolean
        ' When a stop has been requested, the compile is skipped but reported as successful.
        if dostop then
            return true
        end if
        ProgressD.upd("Compiling with nexControl",10)
debug.print("Compiling with nexControl ")
        dim did as Boolean
        dim args as string
        dim x as system.Diagnostics.Process
        dim dir , ln as String
        dim odir as string=system.io.Path.getDirectoryName(fn)
        ofn=pcmb(odir,System.io.Path.GetFileNameWithoutExtension(fn)+".rxe")
        ' Both paths are made relative to the application folder, which is also the working
        ' directory given to callDos, and each argument is quoted so that paths with spaces stay
        ' whole.
        args="""-O="+extd.getRelativePath(extd.appdir,ofn)+""" """+extd.getRelativePath(extd.appdir,fn)+""""

        dim ncp as string=pcmb(extd.appdir,"nbc.exe")

        dim cvar as New dictionary(Of String, String)

        if not io.file.Exists(ncp) then
            extd.msg("Can not find the nexControl Compiler at "+ncp+vbCrLf+"Please Download and Install Nxt Tools from www.robotools.example",msgIcon.error)
            return false
        End If
        dir=extd.appdir
        ' The compiler's PATH lists the Bricxcc install folder and then the application folder.
        cvar("PATH")="C:\Program Files\Bricxcc;"+dir
        d.lresult.logm("cmpl with "+ncp)
debug.print ("cmpl with "+ncp)

        d.lresult.Compile.Filename= fn
        d.lresult.Compile.Error=String.Empty
        ' Results from an earlier compile are cleared before the new process starts, since
        ' gotError2 appends to errors while the process runs.
        errors.clear
        x=extd.callDos(cvar,io.Path.GetFileName(ncp),dir,args,AddressOf gotError2)
debug.print (ncp+" "+args)

        if not x is nothing then
            dim tm as System.IO.StreamReader
            tm=x.StandardOutput
            ' Standard output is read to its end before WaitForExit, so the process cannot stall
            ' on a full output pipe.
            do until tm.EndOfStream
                ln=tm.ReadLine.trim
                d.lresult.logm (ln)
debug.print (ln)

                ' Only this exact trimmed line marks success; every other output line leaves did
                ' false.
                if ln="Download succeeded" then
                    ln="Compiled Ok"
                    did=true
                end if
            loop
            x.WaitForExit()
            x.Close()
        end if
        for each er as String in errors
            d.lresult.logm(er)
debug.print (er)

        next
with d.lresult
        if not did andalso .Compile.Error>String.Empty andalso .Compile.line>0 then
            dim ct as String() = IO.File.ReadAllLines(fn)
            if .Compile.line>=2 then .Compile.l1=ct(.Compile.line-2)
            if .Compile.line<=ct.Length then .Compile.l2=ct(.Compile.line-1)
            if .Compile.line<ct.Length then .Compile.l3=ct(.Compile.line)
        end if
end with
        return did
    End Function
    ''' <summary>
    ''' Runs once for each line the compiler writes to its error stream; empty lines are ignored,
    ''' and in Visual Basic a Nothing line also equals String.Empty here.
    ''' </summary>
    Public Sub gotError2(sender as Object,e as DataReceivedEventArgs)
debug.print(e.Data)
        if e.Data=String.empty then exit sub

        errors.add("Err:"+e.Data)
        if d.lresult.Compile.line=0 then
            dim mt as system.text.RegularExpressions.Match

            mt=system.text.RegularExpressions.Regex.Match(e.data,"nof (.+)")
            if mt.Success then
                dim tm as String = mt.groups(1).value
                d.lresult.Compile.Error=tm
            else
                mt=System.Text.RegularExpressions.Regex.Match(e.data,"([A-Za-z]+\.nxc)\:(\d+)")
                if mt.success then
                    d.lresult.Compile.line=vali(mt.groups(2).value)
                End If
            end if
        End If

    End Sub
    public overrides function doReset as Boolean
        return true
    end function
End Class

''' <summary>
''' Link whose only working part is receiving: send and InitStream do nothing, and havecfg starts
''' the receive thread.
''' </summary>
Public Class nxtcomc
    Inherits ComlinkC

    Private shutd As Integer

    private port as Boolean
    public overrides function tostr as String
        return "Nxt"
    end function

    ''' <summary>
    ''' Clearing topen ends the recv loop at its next pass.
    ''' </summary>
    Public Overrides Sub Close()
        topen=false
    End Sub
    public overrides function havecfg() as boolean
        topen=True
        dim thg as New threading.thread(AddressOf recv)
        thg.Start
        cfg=String.empty.split
        return true
    end function
    public overrides sub send(bp as Integer, sI as Integer,optional doflush as Boolean =false)
    end sub
    public overrides sub InitStream
    end sub
    ''' <summary>
    ''' Polls nxt.rx every 50 ms and copies each character code, up to the first zero, into
    ''' extd.terminalIn at extd.termIdx. The index wraps at 5000, so the buffer works as a ring that
    ''' overwrites its oldest entries.
    ''' </summary>
    Private Sub recv()
        Dim cnt2, num2, no As Integer


        While (extd.running And topen)
            threading.thread.sleep(50)
            dim rd as String
            ' Any exception during a poll is swallowed, and the loop tries again on the next pass.
            try
                ' After more than 20 empty polls in a row, roughly a second, the loop ends if the
                ' brick's program is no longer running; any non-empty read resets the count.
                if no>20 andalso not nxt.running then
                    topen=false
                    exit while
                end if

                rd = nxt.rx()
                If rd Is Nothing Or rd = String.Empty Then
                    no+=1
                    Continue While
                Else
                    no=0
                End If
                For num2 = 0 To rd.Length - 1
                    cnt2 = asc(rd.Chars(num2))
                    If cnt2 = 0 Then
                        Exit For
                    End If
                    extd.terminalIn(extd.termIdx) = cnt2
                    extd.termIdx = (extd.termIdx + 1) Mod 5000
                Next
                Console.Out.WriteLine("Recieved=" + rd)
            catch ex as Exception
            end try
        End While
    End Sub
  
End Class
''' <summary>
''' Runner for the Nxt: sensor reads run on a background thread, and setmotor, servo and sound each
''' throw if nxt is not connected before passing a doS to nxt.drive.
''' </summary>
Public Class nxtSimC
    Inherits runC
    Dim run as Thread
    ''' <summary>
    ''' True while no sensor refresh is pending. updatesensors clears it, and runsimsens sets it
    ''' again before reading, so several requests between two passes cause a single read.
    ''' </summary>
    Dim done as Boolean=True
    Public Sub New

        me.type=1
    End Sub
    private sub runsimsens
        do while extd.running
            Thread.Sleep(50)
            if done then continue do
            done=True
            Dim osens As New List(Of SensorC)
            ' Reads from a copy of the sensor list so that resetsensors clearing or refilling it
            ' cannot break the loop; a failed read leaves that sensor's value as it was.
            osens.AddRange(Me.sensors)
            Dim sense As SensorC
            for each sense in osens
                try
                sense.val=nxt.read(sense.pt,sense.tp,sense.op).ToString
                catch ex as exception
                end try
            next
            me.batlevel = nxt.batt
        loop
    End Sub
    Public Overrides Sub updatesensors()
        ' The polling thread is created on the first call only; later calls just mark a refresh as
        ' pending.
        if run is nothing then
            run=new Thread(AddressOf runsimsens)
            run.Start
        End If
        done=false
    End Sub
    public Overrides Function getmsturn(deg as Integer,sp as Integer) as Integer
        ' Scales degrees by ten whatever the speed, so 90 degrees gives 900.
        return deg*10
    End Function
    public overrides sub close
        if not nxt is nothing then logm(nxt.closeC)
    end sub
    public overrides function isconnected as boolean
        if nxt is nothing then return false
        if nxt.isconnected then return true
        return false
    end function
    public Overrides Function getval(pt as Integer,tp as Integer,op as integer) as Integer
        if not nxt.isconnected then throw new pexception("No Nxt found")
        ' If the read fails, the problem is reported through setProblem and the function ends
        ' without a Return, which gives 0.
        try
            return nxt.read(pt,tp,op)
        catch ex as Exception
            me.setProblem(nothing,"No Nxt found:"+ex.Message)
        end Try
    End Function
    Public Overrides Function moveturn(mm as integer,turn as Integer) as Boolean
        return false
    End Function
    Public Overrides Function turn(deg as Integer) as Boolean
        return false
    end function
    Public Overrides Sub setmotor(ml as Integer, mr as Integer)
        if not nxt.isconnected then throw new pexception("No Nxt found")
        dim ds1 as doS
        ds1.setmotor=true
        ' Both values go through integer division by ten, so ml 75 gives power 7 and mr 55 gives a
        ' tacho limit of 5; mr sets the tacho limit rather than a second power.
        ds1.power=ml \ 10
        ds1.tacholimit=mr \10
        logm(nxt.drive(ds1,"motor"))
   End Sub
    Public Overrides Sub servo(id as Integer, ang as Integer)
        if not nxt.isconnected then throw new pexception("No Nxt found")
        dim ds2 as doS
        ' The sign of ang picks the direction at power 10 and its size sets the tacho limit, so
        ' -30 gives power -10 and limit 30; an angle of 0 sets neither.
        if ang>0 then
            ds2.power=10
            ds2.tacholimit=ang
        elseif ang<0 then
            ds2.power=- 10
            ds2.tacholimit=-ang
        end if
        ds2.servo=true
        logm(nxt.drive(ds2,"servo"))
    End Sub
    Public Overrides Sub sound(freq as Integer,dur as Integer)
        if not nxt.isconnected then throw new pexception("No Nxt found")
        dim ds1 as doS
        ds1.freq=freq
        ds1.duration=dur
        ds1.tone=true
        logm(nxt.drive(ds1,"servo"))
    End Sub
    Public Overrides Sub connect(c as String, cvar as dictionary(of String, String))

        ' Throws when nxtident finds no brick on d.portd; otherwise the link is opened and the
        ' sensor list is rebuilt from settings.
        dim cp as string=nxtident(d.portd)
        if cp =nothing then throw new pexception("No Nxt found")
        logm("Loading Program to: "+cp)
        logm(nxt.initC())
        resetsensors

    End Sub
    public overrides sub resetsensors
        Dim st As String
        Dim cs as integer=-1
        ' The Nxtsensors setting is a space-separated list with one entry per port in order; 'Not
        ' Set' is joined into one token so that it still takes up a port.
        dim tm as string = getETC("Nxtsensors")
        sensors.clear
        for each st in split(tm.Replace("Not Set","Not_Set"))
            ' cs counts every token, skipped ones included, so pt and the number after '@' stay
            ' tied to port position: 'Ultra Not Set Sound' gives Ultra with pt 0 named Ultra@1:0,
            ' and Sound with pt 2 named Sound@3:0.
            cs+=1
            dim tms as new sensorC(st+"@"+CStr(cs+1)+":0",nothing)
            select case st
                case "Not_Set"
                    continue for
                case "Ultra"
                    tms.tp=0
                case "LMotorCN"
                    tms.tp=3 : tms.op=5
                case "LMotorC"
                    tms.tp=3 : tms.op=3
                case "LMotorB"
                    tms.tp=3 : tms.op=2
                case "LMotorA"
                    tms.tp=3 : tms.op=1
                case "Bump"
                    tms.tp=2
                case "BumpLR"
                    tms.tp=8 : tms.op=1
                case "Sound"
                    tms.tp=1
                case "LightOn"
                    tms.tp=5 : tms.op=0
                case "LightOff"
                    tms.tp=5 : tms.op=1
                case "LightAmbient"
                    tms.tp=5 : tms.op=2
                case "LightNorm"
                    tms.tp=5 : tms.op=3
                case "CounterC"
                    tms.tp=4 : tms.op=0
                case "CounterOC"
                    tms.tp=4 : tms.op=1
                case "CounterW"
                    tms.tp=4 : tms.op=2
                Case "Temp"
                    tms.tp=6
                Case "Accel"
                    tms.tp=7
            end select
            ' Names that match no case are still added, with tp and op left as the sensorC
            ' constructor set them.
            tms.pt=cs
            sensors.Add(tms)
        Next
    End Sub
End Class
