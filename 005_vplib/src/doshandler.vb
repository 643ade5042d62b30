' Helps report tool output against source positions. upd and fail forward text to the owning
' cPropGCC object. parseline records a file and line in d.lresult.Compile, together with the
' character offset and length of that line. LinePosStream supplies the offset by counting every
' character it consumes, line breaks included.
Imports vpwidget
Imports vpwidget.compilerC
''' <summary>
''' handels dos output
''' each line is send here as an error
''' </summary>
''' <remarks></remarks>
Public Class dosHandler

  Public obj As Object

  Public Sub New(o As Object)
    obj = o
  End Sub
  Public Overridable Sub err(sender As Object, e As DataReceivedEventArgs)
  End Sub
  Public Overridable Sub console(s As String)
  End Sub

  Public Sub upd(s As String)
    CType(obj, cPropGCC).upd(s)
  End Sub
  Public Sub fail(s As String)
    CType(obj, cPropGCC).failt(s)
  End Sub
  Public Sub parseline(fn As String, ln As Integer)
    Dim i As Integer
    Dim ss As LinePosStream
    Dim s As String
    With d.lresult
      .Compile.Filename = fn
      .Compile.line = ln

      ss = New LinePosStream(fn)
      Try
        For i = 1 To .Compile.line - 1
          ss.ReadLine()
        Next
        .Compile.ByteStart = ss.pos + 1
        s = ss.ReadLine
        .Compile.ByteLength = s.Length
      Finally
        If (ss IsNot Nothing) Then
          DirectCast(ss, IDisposable).Dispose()
        End If
      End Try
    End With
  End Sub
  Public Class LinePosStream : Inherits IO.StreamReader
    Private te As New System.Text.StringBuilder
    Public pos As Integer = 0
    Public Sub New(path As String)
      MyBase.New(path)
    End Sub
    ''' <summary>
    ''' Treats CR LF, LF CR, a lone CR or a lone LF as a single break and counts every consumed
    ''' character in pos. At end of file it returns an empty string rather than Nothing.
    ''' </summary>
    Public Overrides Function ReadLine() As String
      te.Remove(0, te.Length)
      Do
        Dim b As Integer = MyBase.Read
        pos += 1
        Select Case b
          Case 10
            If (MyBase.Peek() = 13) Then
              pos += 1
              MyBase.Read()
            End If
            Exit Do
          Case 13
            If (MyBase.Peek() = 10) Then
              pos += 1
              MyBase.Read()
            End If
            Exit Do
          Case 0, -1
            Exit Do
          Case Else
        End Select
        te.Append(chrw(b))
      Loop
      Return te.ToString
    End Function

    Private Function linebreak(b As Char) As Boolean
      Return b = vbCr Or b = vblf
    End Function

  End Class
End Class
