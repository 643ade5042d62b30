''' <summary>
''' A subclass of DebItem that adds no members of its own.
''' </summary>
Public Class nadap
    Inherits DebItem

End Class
