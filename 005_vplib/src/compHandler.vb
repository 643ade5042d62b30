' Reads compiler error output line by line: each non-empty line is logged in errl, the first
' recognised error is stored in Compile.Error and reported through fail, and all other lines go to
' upd.
Imports vpwidget
Public Class compHandler
    Inherits propgccHandler
    Public Sub New(o As Object)
        MyBase.New(o)
    End Sub
    Public Overrides Sub err(sender As Object, e As System.Diagnostics.DataReceivedEventArgs)
        ' In Visual Basic a Nothing string also equals String.Empty, so null lines return here as
        ' well.
        If e.Data = String.Empty Then Return
        Dim kcpp As System.Text.RegularExpressions.Match, kcpd As System.Text.RegularExpressions.Match
        With CType(obj, cPropGCC)
            .errl.Add(ag.co(1280445685) + e.Data)
            With d.lresult
                If .Compile.Error = String.Empty Then
                    kcpp = System.Text.RegularExpressions.Regex.Match(e.Data, ag.co(1280449895))
                    If kcpp.Success Then
                        kcpd = System.Text.RegularExpressions.Regex.Match(e.Data, ag.co(1280449877))
                        ' The detailed pattern gives the file in group 1, the line in group 2 and
                        ' the message in group 4, and the file and line also locate the error
                        ' through parseline.
                        If kcpd.Success Then
                            .Compile.Error = kcpd.Groups(4).Value
                            parseline(getf(kcpd.Groups(1).Value), vali(kcpd.Groups(2).Value))
                        Else
                            .Compile.Error = kcpp.Groups(1).Value
                        End If
                        fail(e.Data)
                        Return
                    Else
                        kcpp = System.Text.RegularExpressions.Regex.Match(e.Data, ag.co(1280449978))
                        If kcpp.Success Then
                            .Compile.Error = e.Data
                            fail(e.Data)
                            Return
                        End If
                    End If
                End If
            End With
        End With
        upd(e.Data)
    End Sub
End Class
