' The names the code looks hidden strings up by; each is a lookup in StringTable.
Friend Module ag
    Friend Function co(ByVal id As Integer) As String
        Return StringTable.Lookup(id)
    End Function

    Friend Function cFromSID(ByVal id As Integer) As String
        Return StringTable.Lookup(id)
    End Function
End Module

Friend NotInheritable Class eventsolver
    Friend Shared Function co(ByVal id As Integer) As String
        Return StringTable.Lookup(id)
    End Function
End Class
