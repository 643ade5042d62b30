Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property autoL() As String
            Get
                Return CType(Me("autoL"),String)
            End Get
            Set
                Me("autoL") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Auto")>  _
        Public Property bufferL() As String
            Get
                Return CType(Me("bufferL"),String)
            End Get
            Set
                Me("bufferL") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property disconnectInactiveC() As Boolean
            Get
                Return CType(Me("disconnectInactiveC"),Boolean)
            End Get
            Set
                Me("disconnectInactiveC") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property doTrace() As Boolean
            Get
                Return CType(Me("doTrace"),Boolean)
            End Get
            Set
                Me("doTrace") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property showHints() As Boolean
            Get
                Return CType(Me("showHints"),Boolean)
            End Get
            Set
                Me("showHints") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("20")>  _
        Public Property redrawIdle() As Integer
            Get
                Return CType(Me("redrawIdle"),Integer)
            End Get
            Set
                Me("redrawIdle") = CType(value,Integer)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property emailReg() As String
            Get
                Return CType(Me("emailReg"),String)
            End Get
            Set
                Me("emailReg") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property codeReg() As String
            Get
                Return CType(Me("codeReg"),String)
            End Get
            Set
                Me("codeReg") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ftphost() As String
            Get
                Return CType(Me("ftphost"),String)
            End Get
            Set
                Me("ftphost") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("data/graph.jpg")>  _
        Public Property ftpPath() As String
            Get
                Return CType(Me("ftpPath"),String)
            End Get
            Set
                Me("ftpPath") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ftpUser() As String
            Get
                Return CType(Me("ftpUser"),String)
            End Get
            Set
                Me("ftpUser") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ftpPass() As String
            Get
                Return CType(Me("ftpPass"),String)
            End Get
            Set
                Me("ftpPass") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property ftpUpdate() As String
            Get
                Return CType(Me("ftpUpdate"),String)
            End Get
            Set
                Me("ftpUpdate") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("235")>  _
        Public Property brightness() As String
            Get
                Return CType(Me("brightness"),String)
            End Get
            Set
                Me("brightness") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property contrast() As String
            Get
                Return CType(Me("contrast"),String)
            End Get
            Set
                Me("contrast") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(".7")>  _
        Public Property gamma() As String
            Get
                Return CType(Me("gamma"),String)
            End Get
            Set
                Me("gamma") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\graph.jpg")>  _
        Public Property saveFile() As String
            Get
                Return CType(Me("saveFile"),String)
            End Get
            Set
                Me("saveFile") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\rename_data_jpg_with_timestamp.bat")>  _
        Public Property executeFile() As String
            Get
                Return CType(Me("executeFile"),String)
            End Get
            Set
                Me("executeFile") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property uploadSpin() As Boolean
            Get
                Return CType(Me("uploadSpin"),Boolean)
            End Get
            Set
                Me("uploadSpin") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("dso")>  _
        Public Property firstview() As String
            Get
                Return CType(Me("firstview"),String)
            End Get
            Set
                Me("firstview") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property spinFname() As String
            Get
                Return CType(Me("spinFname"),String)
            End Get
            Set
                Me("spinFname") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property appendFile() As Boolean
            Get
                Return CType(Me("appendFile"),Boolean)
            End Get
            Set
                Me("appendFile") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public Property sampleI() As Integer
            Get
                Return CType(Me("sampleI"),Integer)
            End Get
            Set
                Me("sampleI") = CType(value,Integer)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property otherfirmware() As String
            Get
                Return CType(Me("otherfirmware"),String)
            End Get
            Set
                Me("otherfirmware") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("normal")>  _
        Public Property lastsize() As String
            Get
                Return CType(Me("lastsize"),String)
            End Get
            Set
                Me("lastsize") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000000")>  _
        Public Property baud() As Integer
            Get
                Return CType(Me("baud"),Integer)
            End Get
            Set
                Me("baud") = CType(value,Integer)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AUTO")>  _
        Public Property port() As String
            Get
                Return CType(Me("port"),String)
            End Get
            Set
                Me("port") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("80000000")>  _
        Public Property propclock() As Integer
            Get
                Return CType(Me("propclock"),Integer)
            End Get
            Set
                Me("propclock") = CType(value,Integer)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("800, 600")>  _
        Public Property winsize() As Global.System.Drawing.Size
            Get
                Return CType(Me("winsize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("winsize") = CType(value,Global.System.Drawing.Size)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property winloc() As Global.System.Drawing.Point
            Get
                Return CType(Me("winloc"),Global.System.Drawing.Point)
            End Get
            Set
                Me("winloc") = CType(value,Global.System.Drawing.Point)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property pgain1() As Double
            Get
                Return CType(Me("pgain1"),Double)
            End Get
            Set
                Me("pgain1") = CType(value,Double)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property pgain2() As Double
            Get
                Return CType(Me("pgain2"),Double)
            End Get
            Set
                Me("pgain2") = CType(value,Double)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property version() As String
            Get
                Return CType(Me("version"),String)
            End Get
            Set
                Me("version") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property pvert1() As String
            Get
                Return CType(Me("pvert1"),String)
            End Get
            Set
                Me("pvert1") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property pvert2() As String
            Get
                Return CType(Me("pvert2"),String)
            End Get
            Set
                Me("pvert2") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.0001")>  _
        Public Property ptime() As Double
            Get
                Return CType(Me("ptime"),Double)
            End Get
            Set
                Me("ptime") = CType(value,Double)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property clib() As String
            Get
                Return CType(Me("clib"),String)
            End Get
            Set
                Me("clib") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property iupgraded() As Boolean
            Get
                Return CType(Me("iupgraded"),Boolean)
            End Get
            Set
                Me("iupgraded") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:/Program Files (x86)/SimpleIDE/propeller-gcc/bin/propeller-elf-gcc.exe")>  _
        Public Property ccompiler() As String
            Get
                Return CType(Me("ccompiler"),String)
            End Get
            Set
                Me("ccompiler") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:/Program Files (x86)/SimpleIDE/propeller-gcc/bin/bstc.exe")>  _
        Public Property cspin() As String
            Get
                Return CType(Me("cspin"),String)
            End Get
            Set
                Me("cspin") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:/Program Files (x86)/SimpleIDE/propeller-gcc/spin/")>  _
        Public Property cspinlib() As String
            Get
                Return CType(Me("cspinlib"),String)
            End Get
            Set
                Me("cspinlib") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property cfgstr() As String
            Get
                Return CType(Me("cfgstr"),String)
            End Get
            Set
                Me("cfgstr") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property showconsole() As Boolean
            Get
                Return CType(Me("showconsole"),Boolean)
            End Get
            Set
                Me("showconsole") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:/Program Files (x86)/SimpleIDE/propeller-gcc/propeller-load/")>  _
        Public Property cloader() As String
            Get
                Return CType(Me("cloader"),String)
            End Get
            Set
                Me("cloader") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property flags() As String
            Get
                Return CType(Me("flags"),String)
            End Get
            Set
                Me("flags") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property strings() As String
            Get
                Return CType(Me("strings"),String)
            End Get
            Set
                Me("strings") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property firmdir() As String
            Get
                Return CType(Me("firmdir"),String)
            End Get
            Set
                Me("firmdir") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property hwfile() As String
            Get
                Return CType(Me("hwfile"),String)
            End Get
            Set
                Me("hwfile") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property remote() As String
            Get
                Return CType(Me("remote"),String)
            End Get
            Set
                Me("remote") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property xbeeports() As String
            Get
                Return CType(Me("xbeeports"),String)
            End Get
            Set
                Me("xbeeports") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9")>  _
        Public Property level() As Integer
            Get
                Return CType(Me("level"),Integer)
            End Get
            Set
                Me("level") = CType(value,Integer)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("parallax2_11")>  _
        Public Property font() As String
            Get
                Return CType(Me("font"),String)
            End Get
            Set
                Me("font") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property displayindent() As Boolean
            Get
                Return CType(Me("displayindent"),Boolean)
            End Get
            Set
                Me("displayindent") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("""C:\Program Files\PropBasic\PropBasic.exe"" ""{0}"" /Q /VP")>  _
        Public Property propbasic() As String
            Get
                Return CType(Me("propbasic"),String)
            End Get
            Set
                Me("propbasic") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property btports() As String
            Get
                Return CType(Me("btports"),String)
            End Get
            Set
                Me("btports") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property portcfg() As String
            Get
                Return CType(Me("portcfg"),String)
            End Get
            Set
                Me("portcfg") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property recent() As String
            Get
                Return CType(Me("recent"),String)
            End Get
            Set
                Me("recent") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property scale() As String
            Get
                Return CType(Me("scale"),String)
            End Get
            Set
                Me("scale") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property helplinks() As String
            Get
                Return CType(Me("helplinks"),String)
            End Get
            Set
                Me("helplinks") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property tabs() As Byte
            Get
                Return CType(Me("tabs"),Byte)
            End Get
            Set
                Me("tabs") = CType(value,Byte)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property keepstartview() As Boolean
            Get
                Return CType(Me("keepstartview"),Boolean)
            End Get
            Set
                Me("keepstartview") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property windowsizes() As String
            Get
                Return CType(Me("windowsizes"),String)
            End Get
            Set
                Me("windowsizes") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property maintainBAK() As Boolean
            Get
                Return CType(Me("maintainBAK"),Boolean)
            End Get
            Set
                Me("maintainBAK") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property moveOld() As Boolean
            Get
                Return CType(Me("moveOld"),Boolean)
            End Get
            Set
                Me("moveOld") = CType(value,Boolean)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.o"& _ 
            "rg/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")>  _
        Public Property etc() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("etc"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("etc") = CType(value,Global.System.Collections.Specialized.StringCollection)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property runmode() As Integer
            Get
                Return CType(Me("runmode"),Integer)
            End Get
            Set
                Me("runmode") = CType(value,Integer)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property dir() As String
            Get
                Return CType(Me("dir"),String)
            End Get
            Set
                Me("dir") = CType(value,String)
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property custom() As String
            Get
                Return CType(Me("custom"),String)
            End Get
            Set
                Me("custom") = CType(value,String)
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.vplib.My.MySettings
            Get
                Return Global.vplib.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
