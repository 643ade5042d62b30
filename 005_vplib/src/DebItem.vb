Imports System.Windows.Forms

''' <summary>
''' Base user control whose overridable members are all empty here, so subclasses override only what
''' they need.
''' </summary>
Public Class DebItem
    Inherits System.Windows.Forms.UserControl

    Public noupd As Boolean

    Public Overridable Sub upd()
    End Sub
    Public Overridable Sub resiz()
    End Sub

    Public Overridable Sub newfw()
    End Sub
    Public Overridable Sub updscroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class
