' The project's resources the code reads as My.Resources.* (the project has no .resx for them).
Namespace My.Resources
    <HideModuleName()> Friend Module Resources
        ''' <summary>
        ''' The Spin compiler's error line, "file(line:column:length) : error : message": groups are
        ''' the file, line, column, length and message (PropellerC.compile).
        ''' </summary>
        Friend ReadOnly Property dowp() As String
            Get
                Return "^(.+?)\((\d+):(\d+):(\d+)\)\s*:\s*error\s*:\s*(.*)"
            End Get
        End Property

        ''' <summary>The EZLog order picture: missing from the project, so a blank placeholder.</summary>
        Friend ReadOnly Property writethisdownostapebuddy() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(1, 1)
            End Get
        End Property
    End Module
End Namespace
