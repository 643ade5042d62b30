' Holds program-wide shared objects for the debugger and editor plus two file helpers. gettext
' reads a whole text file and rmtmp deletes a file, and both turn failures into quiet defaults.
Imports vpwidget.globals
Imports vpnxt.globalsnxt
Imports system.io
Imports vpe
Imports blackcat

Public Module a
    Public mfiles As New filesP
    Public mobjects As New objectsP

    Public mmem, mcall, mprof, mwatch, mintp, mpins, mtermp As DebItem

    Public Function gettext(ByVal fn As String) As String
        'INPUT: Filename
        'OUTPUT: Testo del file
        'legge un file di testo
        Try
            Dim myreader As IO.StreamReader
            If IO.File.Exists(fn) Then
                Dim estensione As String = IO.Path.GetExtension(fn)
                ' GetExtension includes the dot. One extension is read with the reader's default
                ' encoding detection, and every other extension is read as code page 1252.
                If estensione.ToLower = StringTable.Lookup(1280470564) Then
                    ' Sharing ReadWrite lets the file be read while another process holds it open
                    ' for writing.
                    myreader = New IO.StreamReader(IO.File.Open(fn, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))

                Else
                    myreader = New IO.StreamReader(IO.File.Open(fn, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), Text.Encoding.GetEncoding(1252))
                End If
                Dim t As String = String.Empty
                ' The inner Finally closes the file even if reading fails. The outer Catch then
                ' logs the file name, and the function returns an empty string, as it does for a
                ' missing file.
                Try
                    t = myreader.ReadToEnd
                Finally
                    myreader.Close()
                End Try
                gettext = t
                Exit Function
            End If
        Catch ex As Exception
            Tracer(StringTable.Lookup(1280461594) & fn, 0)
        End Try
        gettext = String.Empty
        'FUNZIONA!!!
    End Function

    Public Sub rmtmp(ByVal fn As String)

        Try
            IO.File.Delete(fn)
        Catch
            'Do Nothing
        End Try
        'leva un file
    End Sub
    Public wl As New vpwidget.DebuggerVars
    Public stackt As New List(Of String)
    Public watchl As New List(Of vpwidget.extch)

    Public mEditor As New Editor
    Public mdbg As allW

    Public adb As vpwidget.Debugger2 = New debuglogic

End Module
