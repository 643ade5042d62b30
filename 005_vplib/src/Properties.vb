' Shows a list of settings as name, value and type rows in the grid dg, backed by the DataTable l.
' The cfg setter builds rows from the names in types and from values parsed out of a string list.
' The getter turns rows with a value back into formatted strings, and done binds l to the grid and
' sets up its columns. Editing a typed row replaces its value through a toggle or picker and
' raises save, and any other value change raises save too. propgccHandler sends both error-stream
' lines and console text to upd.
Imports System.Collections.Generic
Imports System
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Error-stream lines and console text both go to upd, and getf joins a name to the working
''' directory of obj taken as cPropGCC.
''' </summary>
Public Class propgccHandler
    Inherits dosHandler
    Public Sub New(ByVal [o] As Object)
        MyBase.New([o])
    End Sub
    Protected Function getf(ByVal s As String) As String
        Return Globals.pcmb(DirectCast(obj, cPropGCC).workingdir, s)
    End Function
    Public Overrides Sub err(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs)
        upd(e.Data)
    End Sub
    Public Overrides Sub console(ByVal s As String)
        upd(s)
    End Sub
End Class
Partial Public Class Properties
    ''' <summary>
    ''' Columns are name, value and type, read below by index 0, 1 and 2.
    ''' </summary>
    Public l As New DataTable
    Public nam As String
    Public types As String

    Public Event save(ByVal p As Properties)

    Public Sub New()
        InitializeComponent()
        l.Columns.Add(ag.co(1280505077))
        l.Columns.Add(ag.co(1280458929))
        l.Columns.Add(ag.co(1280498287))
    End Sub
    Public Sub clear()
        dg.DataSource = Nothing
        l.Clear()
    End Sub
    ''' <summary>
    ''' A name already present only gets its value replaced and keeps its old type, so addnv("a",
    ''' "1", "x") then addnv("a", "2") leaves one row a, 2, x.
    ''' </summary>
    Public Sub addnv(ByVal n As String, ByVal v As String, Optional ByVal t As String = Nothing)
        For i As Integer = 0 To l.Rows.Count - 1
            If l.Rows(i)(0).ToString() = n Then
                l.Rows(i)(1) = v
                Return
            End If
        Next i
        l.Rows.Add(New Object() {n, v, t})
    End Sub
    Public Sub done()
        vpwidget.globals.Tracer(ag.co(1280498677) & l.Rows.Count, 0)
        dg.DataSource = l
        vpwidget.globals.Tracer(ag.co(1280498657) & dg.ColumnCount, 0)

        ' Only the value column stays editable; done indexes column 2, so it relies on the three
        ' columns added in the constructor.
        dg.Columns(0).ReadOnly = True
        dg.Columns(2).ReadOnly = True

        Dim h(1) As DataGridViewColumnHeaderCell
        h(0) = New DataGridViewColumnHeaderCell()
        h(1) = New DataGridViewColumnHeaderCell()
        h(0).Value = ag.co(1280505077)
        h(1).Value = ag.co(1280458929)
        dg.Columns(0).HeaderCell = h(0)
        dg.Columns(1).HeaderCell = h(1)
    End Sub
    ''' <summary>
    ''' Untyped rows return before anything changes and get the normal text editor; the outer empty
    ''' Catch drops any failure, such as a row not bound to a DataRowView.
    ''' </summary>
    Private Sub dg_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dg.CellBeginEdit
        Try
            Dim v As String
            Dim y As Integer = dg.CurrentCell.RowIndex
            With DirectCast(dg.Rows(y).DataBoundItem, DataRowView).Row
                v = .Item(1).ToString()
                Select Case .Item(2).ToString()
                    ' Toggle: an empty value or the first value becomes the second, and anything
                    ' else, the second included, becomes the first.
                    Case ag.co(1280498643)
                        If v = ag.co(1280506503) Or v = String.Empty Then
                            v = ag.co(1280506522)
                        Else
                            v = ag.co(1280506503)
                        End If
                    Case ag.co(1280503990)
                        v = vpwidget.globals.font2str(Globals.getfont(vpwidget.globals.str2font(v)))
                    Case ag.co(1280498648)
                        v = vpwidget.globals.conv.color2str(Globals.getcolor(vpwidget.globals.conv.str2color(v)))
                    Case ag.co(1280498628)
                        v = Globals.gettypew(dg(1, y).Value.ToString)
                    Case ag.co(1280462500)
                        v = Globals.getFile(vpwidget.globals.extd.visdir, v, ag.co(1280498231), True)
                    Case Else
                        Return
                End Select
                ' A typed row took its value from its toggle or picker: no text editor opens.
                If .Item(2).ToString() > String.Empty Then e.Cancel = True
                .Item(1) = v
                Try
                    RaiseEvent save(Me)
                Catch exc As Exception
                    vpwidget.globals.extd.errmsg(exc, ag.co(1280498295), String.Empty)
                End Try
            End With
        Catch
        End Try
    End Sub

    Private Sub dg_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dg.CellValueChanged
        Try
            RaiseEvent save(Me)
        Catch exc As Exception
            vpwidget.globals.extd.errmsg(exc, ag.co(1280498295), String.Empty)
        End Try
    End Sub

    Public Property cfg() As List(Of String)
        Get
            Dim ret As New List(Of String)
            For i As Integer = 0 To l.Rows.Count - 1
                ' Rows with an empty value are left out, so the list can be shorter than the
                ' table.
                If l.Rows(i)(1).ToString > String.Empty Then _
                    ret.Add(String.Format(ag.co(1280470481), l.Rows(i)(0).ToString, l.Rows(i)(1).ToString))
            Next i
            Return ret
        End Get
        Set(ByVal value As List(Of String))
            Dim dummy As String = Nothing
            ' types is a comma-separated list of "name" or "name=type" (a widget's list ends in a
            ' comma that its type adds to); only these names become rows, in this order.
            For Each t As String In types.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim n() As String = t.Split("="c)
                Dim v As String = String.Empty
                ' If a name appears more than once, the last entry wins; a name with no entry gets
                ' an empty value.
                For Each val As String In value
                    Dim nn As String = vpwidget.globals.d.cfg.parsenamevalue(val, dummy)
                    If nn = n(0) Then v = dummy
                Next
                addnv(n(0), v, If(n.Length = 1, String.Empty, n(1)))
            Next
        End Set
    End Property

    ''' <summary>
    ''' An empty handler keeps the grid from showing its default error dialog on data errors.
    ''' </summary>
    Private Sub dg_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dg.DataError
    End Sub
End Class
