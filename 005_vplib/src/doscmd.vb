' Runs an external program with redirected output and sends what it writes into a caller-supplied
' message list through overridable hooks. With doerr set, standard output is read asynchronously
' into stdout, while standard error is read character by character on the calling thread and built
' into lines for errout. With doerr cleared the roles swap: standard error arrives asynchronously
' to errout, and standard output is read line by line into stdout. The read loop polls the shared
' extd.stresult flag, which the base errout(String) sets; when the flag reads true the child is
' killed and run throws. doscmdtest runs a command through a subclass that discards all output.
Imports vpwidget
Imports vpwidget.compilerC
Public Class doscmd

  ''' <summary>
  ''' Holds the caller's list, captured by run so that the event handlers and hooks append to it.
  ''' </summary>
  Protected errl As List(Of String)
  Protected sb As New System.Text.StringBuilder
  Public doerr As Boolean = True

  Public Sub run(titl As String, ByRef _errl As List(Of String), app As String, Optional arg As String = "", Optional workingdir As String = Nothing, Optional setd As Dictionary(Of String, String) = Nothing)
    _errl.Add(String.Format("Running: {0})", titl, app, arg))
    Using proc As New Process

      errl = _errl

      If setd IsNot Nothing Then
        For Each k As String In setd.Keys
          ' Each value is expanded against the current environment and set on this process, so the
          ' child started below inherits it.
          Dim ev As String = Environment.ExpandEnvironmentVariables(setd(k))
          Environment.SetEnvironmentVariable(k, ev)
        Next
      End If
      With proc.StartInfo
        .FileName = app
        .UseShellExecute = False
        ' When no working directory is given, the program's own folder is used.
        .WorkingDirectory = If(workingdir Is Nothing, IO.Path.GetDirectoryName(app), workingdir)
        .CreateNoWindow = True
        .RedirectStandardError = True
        .RedirectStandardOutput = True
        .Arguments = arg
      End With
      If doerr Then
        AddHandler proc.OutputDataReceived, AddressOf td
      Else
        AddHandler proc.ErrorDataReceived, AddressOf tc
      End If
      Try
        proc.Start()
      Catch ex As Exception
        Throw New Exception("Failed to execute: " & app, ex)
      End Try
      If doerr Then
        proc.BeginOutputReadLine()
      Else
        proc.BeginErrorReadLine()
      End If

      Dim sr As IO.StreamReader
      If doerr Then
        sr = proc.StandardError
      Else
        sr = proc.StandardOutput
      End If
      While True
        ' This is checked before every read, so an error reported mid-run stops the child instead
        ' of waiting for it to finish.
        If extd.stresult Then
          Try
            proc.Kill()
          Catch ex As Exception
          End Try
          Exit While
        End If
        If sr.EndOfStream Then
          Exit While
        End If

        If doerr Then
          Dim b As Integer = sr.Read
          If b > 0 Then
            Dim c As Char = ChrW(b)
            ' A subclass that returns True consumes the character. The base version returns False,
            ' so the character falls through to line assembly.
            If errout(c) Then
              'done
            ElseIf c = vbCr Or c = vblf Then
              ' A line break flushes the buffer only when it holds non-blank text, so CR LF yields
              ' one line rather than an extra empty one.
              Dim s As String = sb.ToString.Trim
              If (s.Length > 0) Then
                errout(sb.ToString)
                sb.Length = 0
              End If
            Else
              sb.Append(c)
            End If
          Else
            Threading.Thread.Sleep(10)
          End If
        Else
          Dim s = sr.ReadLine
          stdout(s)
        End If
      End While
      proc.WaitForExit()
      ' Flushes a final error line that had no trailing line break.
      Dim st As String = sb.ToString.Trim
      If (st.Length > 0) Then
        errout(st)
      End If
      If extd.stresult Then
        Throw New Exception("Failed to execute: " & titl)
      End If
    End Using
  End Sub
  Private Sub tc(b As Object, c As System.Diagnostics.DataReceivedEventArgs)
    If c.Data > String.Empty Then
      errout(c.Data)
    End If
  End Sub
  Private Sub td(b As Object, c As System.Diagnostics.DataReceivedEventArgs)
    If c.Data > String.Empty Then
      stdout(c.Data)
    End If
  End Sub
  Public Overridable Function errout(s As Char) As Boolean
  End Function
  Public Overridable Sub errout(s As String)
    errl.Add("Error: " + s)
    extd.stresult = Global.vpwidget.stateResult.errunit
  End Sub
  Public Overridable Sub stdout(s As String)
    errl.Add(s)
  End Sub
End Class
Public Class doscmdtest
  Private NotInheritable Class cx : Inherits doscmd
    Public Overrides Function errout(b As Char) As Boolean
      ' Consumes every error character, so nothing is ever buffered or reported.
      Return True
    End Function
    Public Overrides Sub errout(b As String)
    End Sub
    Public Overrides Sub stdout(b As String)
    End Sub
  End Class
  Public Sub bb()
    Dim c As New cx
    With c
      .run(String.Empty, New List(Of String), "cmd.exe", "/c dir")
    End With
  End Sub
End Class
