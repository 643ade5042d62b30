' Handles build console output: a line matching the error pattern records its message and source
' position for the first error only, then every matching line is passed to fail.
Imports System.Text.RegularExpressions
Imports vpwidget

Public Class spinHandler
    Inherits propgccHandler
    Sub New(ByVal o As Object)
        MyBase.New(o)
    End Sub

    Public Overrides Sub console(ByVal s As String) 
        Dim r As Match = Regex.Match(s, co(1280449839))
        If r.Success Then
            With vpwidget.globals.d.lresult
                If .Compile.line = 0 Then
                    .Compile.[Error] = r.Groups(4).Value
                    parseline(getf(r.Groups(1).Value & co(1280470564)), vali(r.Groups(2).Value))
                End If
            End With
            fail(s) 
        End If
    End Sub
End Class
