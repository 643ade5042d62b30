''' <summary>
''' Holds shared word and item lists split from StringTable entries; the module constructor fills
''' them once, before first use.
''' </summary>
Module StringLists

    Public WordList, ItemList As List(Of String)
    Public CommaItems As String() = StringTable.Lookup(1280502292).Split(",")

    Sub New()
        WordList = New List(Of String)
        ItemList = New List(Of String)

        WordList.AddRange(StringTable.Lookup(1280502385).Split)

        ItemList.AddRange(StringTable.Lookup(1280502381).Split(","))
    End Sub
    Public Codes() As Integer = {1, 11, 12}

End Module
