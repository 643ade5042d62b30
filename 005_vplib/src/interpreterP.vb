' Runs a typed debugger console in the text box tt. Pressing Enter takes the text after the
' nearest prompt that starts a line and runs it as a command. The reply and a fresh prompt are
' then inserted at the caret. Two prefixes set or read a variable through adb. Otherwise the first
' character picks undo, stepping, run, pause, animation, a watch condition or a memory read. An
' empty entry repeats lastcmd, and dowhile writes watch conditions into the object held by
' mdbg.whileV.
Imports System.Text.RegularExpressions
Imports vpwidget

Public Class interpreterP

  Private lastcmderror As Integer
  Private lastcmd As String = String.Empty

  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Seeds an empty console with one prompt so the backward scan in tt_KeyPress has a command start
  ''' to find.
  ''' </summary>
  Overrides Sub upd()
    If not tt Is Nothing andalso tt.Text = String.Empty Then
      tt.Text = co(1280469754)
    End If
  End Sub

  Private Sub tt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tt.KeyPress
    If e.KeyChar = vpwidget.globals.vbCr Then
      Try
        Dim dbgcmdstr As String
        Dim res As String

        ' Default reply, kept when no branch replaces it, such as an unknown letter or a failed
        ' undo.
        res = co(1280469726) & vpwidget.globals.vbCrLF & co(1280469254)

        Dim cursorpos As Integer
        Dim posn As Integer

        cursorpos = tt.SelectionStart
        posn = cursorpos - 1
        ' Walks back from the caret to a prompt character at index 0 or right after a line feed; a
        ' prompt mid-line counts as text, and if none is found Enter is left to the text box.
        While posn >= 0
          If tt.Text(posn) <> co(1280469754) Then
            posn -= 1
          ElseIf posn > 0 AndAlso tt.Text(posn - 1) <> vpwidget.globals.vblf Then
            posn -= 1
          Else
            ' The command is only the text between that prompt and the caret; anything right of
            ' the caret is ignored.
            dbgcmdstr = tt.Text.Substring(posn + 1, cursorpos - posn - 1)
            if dbgcmdstr = string.empty then dbgcmdstr = lastcmd
            lastcmd = dbgcmdstr

            ' Every command stops animation, and only the a command turns it back on.
            mdbg.animate = false
            If dbgcmdstr.StartsWith(co(1280469318)) Then
              Dim m = Regex.Match(dbgcmdstr, co(1280469324))
              res = co(1280469414)
              If m.Success Then
                Dim varname As String = m.Groups(1).Value
                Dim value As String = m.Groups(2).Value
                res = co(1280469490)
                if adb.DoUpdateVar(varname, value, wl) Then
                  res = String.Format(co(1280469458), value, varname)
                End If
              End If
            ElseIf dbgcmdstr.StartsWith(co(1280469448)) Then
              Dim oldvl = String.Empty
              ' Everything from character index 6 on is taken as the variable name.
              Dim varname As String = dbgcmdstr.Substring(6)
              If adb.GetVar(varname, oldvl) Then
                res = String.Format(co(1280469044), varname, oldvl)
              Else
                res = co(1280469034) & varname
              End If
            Else
              Select If(dbgcmdstr = String.Empty, " "c, dbgcmdstr.Chars(0))
              Case "b"c
                If Not adb.DoSingleUndo Then Exit Select
                res = co(1280468996)
              Case "s"c
                Dim howmany As Integer = 1
                ' The count after s is floored at 1, so s3 steps three times and s0 steps once.
                If dbgcmdstr.Length > 1 Then howmany = Math.max(1,vali(dbgcmdstr.Substring(1)))
                res = If(howmany = 1,co(1280469119),String.Format(co(1280469073),howmany))
                For n As Integer = 1 To howmany
                  ' Each step needs waitpaused(20) to succeed first; otherwise stepping stops
                  ' early with its own reply.
                  If Not mdbg.waitpaused(20) Then
                    res = co(1280469064)
                    Exit Select
                  End If
                  If adb.DoStepInto Then
                    mdbg.setrun(true)
                  End If
                Next
              Case "r"c
                mdbg.dorun
                res = co(1280469130)
              Case "p"c
                adb.DoPause()
                res = co(1280469240)
              Case "a"c
                mdbg.animate = True
                res = co(1280469224)
              Case "w"c, "u"c
                res = dowhile(dbgcmdstr)
              Case "g"c
                Dim mem As Integer = Nothing, outdata As Integer = Nothing
                ' A bare g leaves mem at 0; otherwise the digits get a fixed prefix and are parsed
                ' by CInt.
                If dbgcmdstr.Length > 1 Then mem = CInt(co(1280469212) & dbgcmdstr.Substring(1))
                d.com.Read(mem, outdata)
                res = String.Format(co(1280469195), mem, outdata)
              End Select
            End If

            tt.Text = tt.Text.Insert(cursorpos, vpwidget.globals.vbCrLF & res & vpwidget.globals.vbCrLF & co(1280469754))
            ' Moves the caret past two CRLF pairs, the reply and the one-character prompt, hence
            ' the extra 5.
            tt.SelectionStart = cursorpos + res.Length + 5
            tt.ScrollToCaret()
            ' Marking the key handled stops the text box from adding its own newline.
            e.Handled = True
            tt.Focus()
            Exit While
          End If
        End While
      Catch ex As Exception
        extd.msg(ex.Message, co(1280470877))
      End Try
    End If
  End Sub

  Public Function dowhile(ByVal s As String) As String
    Dim res As String = String.Empty
    Dim m As Match
    Dim w As allW.whileC = mdbg.whileV

    If s <> String.Empty Then
      ' The first character sets iswhile; both patterns must yield a name, a one-character mode
      ' and a value in groups 1 to 3.
      If s.Chars(0) = co(1280468796) Then
        m = Regex.Match(s, co(1280468772))
        w.iswhile = True
        res &= co(1280468766)
      Else
        m = Regex.Match(s, co(1280468745))
        w.iswhile = False
        res &= co(1280468835)
      End If

      If m.Success Then
        w.name = m.Groups(1).value
        w.mode = m.Groups(2).value.Chars(0)
        w.val = vpwidget.globals.val(m.Groups(3).value)
        res &= string.Format(co(1280468846),w.name,w.mode,w.val)
        ' started is set only on a match, so a malformed condition returns just the variant's
        ' heading.
        w.started = True
      End If
    End If
    W = Nothing
    Return res
  End Function
End Class
