''' <summary>
''' The DDE server's words (ddeServerC). bt holds the command and item words by position, and at 0
''' and 1 the values the "$spacer" and "$update" pokes (bs) set: the list separator and the advise
''' interval in ms. bu holds the formats served. The words are those the sample client (002) sends;
''' positions whose word it does not show hold NUL, which no DDE command can contain.
''' </summary>
Friend Module ac
    Friend bt As String() = newbt()
    Friend ReadOnly bs As New List(Of String) From {"$spacer", "$update"}
    Friend ReadOnly bu As Integer() = StringLists.Codes

    Private Function newbt() As String()
        Dim t(56) As String
        For i As Integer = 0 To 56
            t(i) = vbNullChar
        Next
        t(0) = "," : t(1) = "100"
        t(3) = "connect" : t(5) = "disconnect" : t(14) = "unlink" : t(54) = "unadvise" : t(56) = "list"
        t(31) = "^detail\((.+)\)$" : t(50) = "^link\(([^,]+),(.+)\)$" : t(52) = "^load\((.+)\)$" : t(55) = "^unlink\(([^,]+),(.+)\)$"
        Return t
    End Function
End Module

''' <summary>
''' The DDE topics and fixed request items aviseC reads. The topic's index is the mode: 0 and 1
''' send on every timer tick, "rise" and "fall" when the trigger channel crosses the level (as in
''' "rise_n_5000_n_m"). The request navereq(i) gives navevals(i), except navereq(2), which gives
''' getns; navevals(0) also separates the values.
''' </summary>
Friend NotInheritable Class aviseTables
    Friend Shared ReadOnly modes As String() = {newname, "poll", "rise", "fall"}
    Friend Shared ReadOnly navereq As New List(Of String) From {"av_r_sep", "av_r_nl", "av_r_ns"}
    Friend Shared ReadOnly navevals As String() = {",", vbCrLf}

    ''' <summary>
    ''' Index of the data frame being received.
    ''' </summary>
    Friend Shared ReadOnly Property getns() As Integer
        Get
            Return vpwidget.globals.d.dat.nowintidx
        End Get
    End Property
End Class
