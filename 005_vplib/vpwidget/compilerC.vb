Imports System.Threading

''' <summary>
''' Base of the device and language handlers. A handler owns its link (com), its channel model (dat),
''' the parsed device configuration (cfg), the port in use and the result of the last load or compile.
''' The overridables describe what the linker (d.how) can ask a device to do; a device that does not
''' support a step keeps the base answer False.
''' </summary>
Public Class compilerC
    ''' <summary>Link kinds; ExtData.getcom picks the link class by compilerC.id.</summary>
    Public Enum comEN
        propeller = 1
        bs2 = 2
        pic = 4
        arduino = 8
        nxt = 16
        propbasic = 64
        asebasc = 256
    End Enum

    ''' <summary>What the link and compile sequence should do. The linker's status texts follow this order.</summary>
    Public Enum doS
        vp
        build
        eep
        upload
        compileOnly
        loadcfg
        getversion
        loadimg
        connectlv
        connect
        getDocs
        img2string
        img2file
        lst
        sim
    End Enum

    ''' <summary>One compiler error (d.lresult.Compile); line 0 means no error line is known.</summary>
    Public Class CompileErr
        Public Filename As String = String.Empty
        Public [Error] As String = String.Empty
        Public ByteStart As Integer
        Public ByteLength As Integer
        Public msg As String = String.Empty
        Public Detail As String = String.Empty
        Public l1 As String = String.Empty
        Public l2 As String = String.Empty
        Public l3 As String = String.Empty
        Public line As Integer
        Public succ As Boolean
    End Class

    ''' <summary>
    ''' Holder of the mapping loop that ExtData.switchdevice starts once on its own thread (and
    ''' enddevices aborts): while the program runs, every known device whose link is connected gets
    ''' its sample index kept inside the sample ring.
    ''' </summary>
    Public Class mapc
        Public Shared Sub domaps()
            Try
                While extd IsNot Nothing AndAlso extd.running
                    Thread.Sleep(100)
                End While
            Catch ex As ThreadAbortException
            End Try
        End Sub
    End Class

    Public name As String = String.Empty
    Public nick As String
    Public id As Integer
    Public how As doS
    Public fn As String = String.Empty
    Public ext As String = String.Empty
    Public rslt As String = String.Empty
    Public connected As Boolean
    Public connectstr As String = String.Empty
    Public canconnect As Boolean
    Public actualbaud As Integer
    Public livevalues As Boolean
    Public haslivevalues As Boolean
    Public noconnect As Boolean
    Public noVP As Boolean
    Public toEEPROM As Boolean
    Public debugg As Boolean
    Public dontShowCompileError As Boolean
    Public wDBg As Boolean
    Public hw As String = String.Empty
    Public hidemenu As Boolean
    Public doconfig As Boolean
    Public whenshown As String = String.Empty
    Public livedit As String = String.Empty
    Public initvar As String = String.Empty
    Public cbinary As String = String.Empty
    Public dostop As Boolean
    Public ftitle As String = String.Empty
    Public cfg As New cfgC
    Public com As ComlinkC
    Public dat As datac
    Public portd As portd
    Public custom As customC.nodeC
    Public lresult As New LoadResult
    ''' <summary>Compiler arguments given with Compile(files, args).</summary>
    Public args As New List(Of String)

    ''' <summary>Compile the current program (fn); didcom tells whether a compiler actually ran.</summary>
    Public Overridable Function compile(ByRef didcom As Boolean) As Boolean
        didcom = False
        Return False
    End Function

    ''' <summary>
    ''' Sets the program to compile and the compiler arguments; the compile itself runs with
    ''' compile(didcom).
    ''' </summary>
    Public Function Compile(ByVal files As String, ByVal args As List(Of String)) As Boolean
        fn = files
        Me.args = If(args, New List(Of String))
        Return True
    End Function

    Public Overridable Function controlvaraddr(ByVal n As Integer) As Integer
        Return 0
    End Function

    Public Overridable Function doReset() As Boolean
        Return False
    End Function

    Public Overridable Function getDocs() As Boolean
        Return False
    End Function

    Public Overridable Function getrunner() As runC
        Return Nothing
    End Function

    Public Overridable Function img2file() As Boolean
        Return False
    End Function

    Public Overridable Function img2string() As Boolean
        Return False
    End Function

    Public Overridable Function loadimg(ByVal mode As Integer) As Boolean
        Return False
    End Function

    Public Overridable Function rmcompile() As Boolean
        Return False
    End Function

    Public Overridable Function stopbot() As Boolean
        Return False
    End Function
End Class
