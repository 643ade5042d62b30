' Installs and removes plugins packaged as password-protected zip archives. addNewComp extracts an
' archive into the application directory, requires a cdf entry, keeps a copy of the archive with
' the vplug suffix and opens its help. unzip deletes every file an archive lists, then the archive
' itself. The dialog and addmenu both list the archives found in the plugin directory, and every
' extracted or deleted path must first pass isUnderDir.
Imports vpwidget
Imports System.IO

Public Class Plugins

    ''' <summary>
    ''' Removes a plugin by deleting each file its kept archive lists, skipping directory entries
    ''' and paths outside the application directory. On the first delete that throws, it reports the
    ''' file, runs restartclean and returns with the archive still in place.
    ''' </summary>
    Private Sub unzip(ByVal zppath As String)
        With vpwidget.globals.extd

            Using s As New ICSharpCode.SharpZipLib.Zip.ZipFile(zppath)
                s.Password = "v+p"
                Dim z As ICSharpCode.SharpZipLib.Zip.ZipEntry
                For Each z In s
                    If z.IsDirectory Then
                    Else
                        Try
                            Dim target As String = pcmb(.appdir, z.Name)
                            If Not isUnderDir(.appdir, target) Then Continue For
                            ' File.Delete does not throw for a file that is already absent, so a
                            ' partly removed plugin can be removed again.
                            System.IO.File.Delete(target)
                        Catch ex As Exception
                            .msg("Cannot delete file : " & z.Name, "Update plugin error")
                            restartclean()
                            Return
                        End Try
                    End If
                Next

            End Using

            .msg("Installation finished ! ", "Update finished ...")
            Try
                System.IO.File.Delete(zppath)
            Catch ex As Exception
                .errmsg(ex, "Couldn't delete ", String.Empty)
            End Try

            'now we close the system ...

            restartclean()
            ' PropScope builds its shown page again and loads the card, as its Restart does.
            If TypeOf mf Is propscope Then mpscope.Tabchange(Nothing, Nothing) : mpscope.loadfw()

            fillpL()

        End With
    End Sub

    ''' <summary>
    ''' Compares full paths ordinally without case, with a trailing separator on the root: base
    ''' C:\app gives C:\app\, so C:\apple\x.dll fails and ..\x.dll, resolving to C:\x.dll, fails
    ''' too. An empty or null base means the current directory.
    ''' </summary>
    Private Shared Function isUnderDir(ByVal baseDir As String, ByVal target As String) As Boolean
        Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(target)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Any exception during extraction is rethrown wrapped in vpex, including the IOException
    ''' raised here for an escaping entry. Files already written stay on disk, and a missing cdf
    ''' entry is only detected after every entry has been extracted.
    ''' </summary>
    Public Shared Sub addNewComp(ByVal file_name As String)

        With vpwidget.globals.extd
            'try to unzip in the .application/ directory


            Dim files As New System.Collections.Generic.List(Of String)

            'need to find first 'cdf' files 
            Dim cdfFile As String = String.Empty
            Try

                'The actual unzipping code
                Using s As New ICSharpCode.SharpZipLib.Zip.ZipInputStream(System.IO.File.OpenRead(file_name))
                    s.Password = "v+p"
                    Dim theEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry

                    Do
                        theEntry = s.GetNextEntry()
                        If theEntry Is Nothing Then Exit Do


                        If theEntry.IsDirectory Then
                            Dim dirPath As String = pcmb(.appdir, theEntry.Name)
                            If Not isUnderDir(.appdir, dirPath) Then
                                Throw New IOException("Invalid entry name : " & theEntry.Name)
                            End If
                            Directory.CreateDirectory(dirPath)
                            Continue Do

                        End If


                        'hopefully the string can't be empty ....
                        If theEntry.Name.Length = 0 Then Continue Do


                        'make sure directory exists and triggers IO er if it doesn't.

                        Dim fullFileName As String = pcmb(.appdir, theEntry.Name)
                        If Not isUnderDir(.appdir, fullFileName) Then
                            Throw New IOException("Invalid entry name : " & theEntry.Name)
                        End If
                        Dim directorypath As String = System.IO.Path.GetDirectoryName(fullFileName)

                        If System.IO.Directory.Exists(directorypath) = False Then

                            System.IO.Directory.CreateDirectory(directorypath)

                        End If


                        Dim streamWriter As FileStream = File.Create(fullFileName)
                        ' VB sizes arrays by upper bound, so this buffer holds 2049 bytes; the
                        ' loop below copies whatever count Read returns until it returns zero.
                        Dim data(2048) As Byte

                        ' If several entries have this extension, the last one read wins.
                        If System.IO.Path.GetExtension(theEntry.Name) = sf.cdf Then
                            cdfFile = theEntry.Name
                        End If

                        'The buffer read and write
                        Do
                            Dim size As Integer = s.Read(data, 0, data.Length)

                            If size <= 0 Then Exit Do

                            streamWriter.Write(data, 0, size)

                        Loop

                        streamWriter.Close()
                        files.Add(theEntry.Name)
                    Loop
                End Using

            Catch ex As Exception
                Throw New vpex("Couldn't unzip into ", ex, "Problem unzipping")
            End Try

            If cdfFile = String.Empty Then

                Throw New vpex("Didn't find .cdf file - plugin wasn't defined correctly ", Nothing, "Problem unzipping")

            End If


            'add a zip file to the plugin directory ..

            cdfFile = pcmb(.appdir, cdfFile)
            ' Drops the final three characters, so C:\app\foo.xyz becomes C:\app\foo. and the
            ' suffixes are appended after the dot.
            cdfFile = cdfFile.Substring(0, cdfFile.Length - 3)
            Try
                ' Overwrites an earlier copy. Failures here are caught, and the install still goes
                ' on to help and restart.
                System.IO.File.Copy(file_name, cdfFile & sf.vplug, True)
                Dim z As New FileAttributes
                z = FileAttributes.Normal
                System.IO.File.SetAttributes(cdfFile & sf.vplug, z)

            Catch ex As Exception

            End Try

            Help.ShowHelp(mf, cdfFile & sf.chm)

            restartclean()
        End With
    End Sub


    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Set before closing so ShowDialog returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()


    End Sub

    ''' <summary>
    ''' Opens the help file named after the selected plugin. Does nothing without a selection.
    ''' </summary>
    Private Sub pluginInfo(ByVal s As Object, ByVal e As System.EventArgs) Handles infoB.Click

        If pL.SelectedItem Is Nothing Then
            Return
        End If


        Dim ss As String = pL.SelectedItem.ToString

        Help.ShowHelp(Me, String.Format("{0}{1}.chm", vpwidget.globals.extd.plugindir, ss))

    End Sub

    Public Shared Sub downloadnew()
        globals.getURL(".plugins.html")
    End Sub

    Private Sub newPlugin(ByVal s As Object, ByVal e As System.EventArgs) Handles addB.Click
        downloadnew()

    End Sub

    ''' <summary>
    ''' Removes the selected plugin through unzip, using its kept archive.
    ''' </summary>
    Private Sub delPlugin(ByVal s As Object, ByVal e As System.EventArgs) Handles delB.Click

        If pL.SelectedItem Is Nothing Then
            Return
        End If

        Dim ss As String = pL.SelectedItem.ToString

        ' Concatenated directly, so plugindir must end with a separator: "C:\p\" and "foo" give
        ' "C:\p\foo.vplug", the archive addNewComp kept.
        Dim dir As String = String.Format("{0}{1}.{2}", vpwidget.globals.extd.plugindir, ss, sf.vplug)

        unzip(dir)

    End Sub


    Private Sub loadEvectlib(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fillpL()

    End Sub

    ''' <summary>
    ''' Lists the archives by file name without extension and selects the first. If the directory
    ''' cannot be read, it returns before clearing, so the previous entries stay.
    ''' </summary>
    Private Sub fillpL()


        Dim ff As FileInfo()
        With vpwidget.globals.extd
            Dim di As DirectoryInfo
            Dim p As String


            di = New DirectoryInfo(.plugindir)
            Try
                ff = di.GetFiles("*." & sf.vplug)

            Catch ex As Exception
                Return

            End Try
            pL.Items.Clear()

            For Each f As FileInfo In ff
                Try

                    p = f.Name
                    'take out the extension 
                    p = Path.GetFileNameWithoutExtension(p)
                    pL.Items.Add(p)

                Catch ex As Exception
                    .errTrace(ex)
                End Try
            Next
            If pL.Items.Count > 0 Then pL.SelectedIndex = 0

        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the plugins menu from the archives in the plugin directory. If that directory
    ''' cannot be read, the menu is left unchanged.
    ''' </summary>
    Public Shared Sub addmenu()
        Dim ff As FileInfo()
        Try
            With vpwidget.globals.extd
                Dim di As DirectoryInfo

                di = New DirectoryInfo(.plugindir)
                ff = di.GetFiles("*.vplug")
            End With
        Catch ex As Exception
            Return

        End Try

        'first get the menu ( if vp has been built, so umF() can still be null )

        Dim mit As System.Windows.Forms.ToolStripItemCollection
        'if only this is built then we have different things ...

        If mfvp Is mf Then
            ' Uses the menu of mfvp when mf is that same object, and otherwise the menu of
            ' mpscope.
            mit = mfvp.pluginsMenuItem.DropDownItems

        Else
            mit = mpscope.pluginsMenuItem.DropDownItems
        End If

        'dont remove the 3 first item ... the'll always be displayed nex, level and then plugins ...
        For i As Integer = mit.Count - 1 To 3 Step -1
            ' Removing from the end keeps the indexes valid. With 7 items it removes 6, 5, 4 and
            ' 3, leaving the first three.
            mit.RemoveAt(i)
        Next

        Dim p As String
        Dim f As FileInfo
        For Each f In ff

            Try
                p = f.Name
                p = Path.GetFileNameWithoutExtension(p)

                ' Each item shows the plugin name, which showinfo reads back when the item is
                ' clicked.
                mit.Add(p, Nothing, AddressOf showinfo)


            Catch ex As Exception
                vpwidget.globals.extd.errTrace(ex)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' ToolStripItem.ToString returns the item's Text, which is the plugin name set by addmenu.
    ''' </summary>
    Public Shared Sub showinfo(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim o As String
        o = sender.ToString

        Help.ShowHelp(mf, String.Format("{0}{1}.chm", vpwidget.globals.extd.plugindir, o))
        Return


    End Sub

End Class
