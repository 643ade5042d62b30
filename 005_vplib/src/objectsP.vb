' Shows the tree held in vpwidget.extd.spinObject in TreeView2 and keeps a text log in TextBox1.
' upd swaps that tree in only when it differs from the one shown, then greys the node whose Name
' matches the selected tab's file. Clicking a node passes its Name and the root's Tag to
' mdbg.selectFile.
Imports vpwidget

Public Class objectsP

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns True as soon as the trees differ in Text, Name, child count or any child pair,
    ''' compared by index; False only when every level matches.
    ''' </summary>
    Private Function equal(ByVal n As TreeNode, ByVal p As TreeNode) As Boolean
        If n.Text = p.Text AndAlso n.Name = p.Name Then
            If n.Nodes.Count = p.Nodes.Count Then

            Else
                Return True
            End If
        Else
            Return True

        End If
        For i As Integer = 0 To n.Nodes.Count - 1

            If equal(n.Nodes(i), p.Nodes(i)) Then
                Return True
            End If

        Next

        Return False
    End Function
    Public Overrides Sub upd()

        Try


            If vpwidget.extd.spinObject IsNot Nothing Then

                ' Rebuilds only when the view is empty or equal reports a difference, so an
                ' unchanged tree is not cleared and re-added.
                If TreeView2.Nodes.Count = 0 OrElse equal(vpwidget.extd.spinObject, TreeView2.Nodes(0)) Then
                    TreeView2.BeginUpdate()
                    Try
                        TreeView2.Nodes.Clear()

                        TreeView2.Nodes.Add(vpwidget.extd.spinObject)
                        TreeView2.ExpandAll()
                    Catch ex As Exception

                    End Try

                    TreeView2.EndUpdate()
                End If
            End If
            ' Resets every node to white first, so only the current tab's node stays grey.
            cleartn(TreeView2.Nodes)

            Try
                ' Find matches Name keys at any depth; failures such as no selected tab are
                ' ignored.
                Dim tns() As TreeNode = TreeView2.Nodes.Find(CType(mdbg.tab.SelectedTab.Tag, tabdata).fn, True)
                If tns IsNot Nothing AndAlso tns.Length > 0 Then
                    tns(0).BackColor = Color.LightGray
                End If
                TreeView2.SelectedNode = Nothing

            Catch

            End Try
        Catch ex As Exception
            Tracer(eventsolver.co(1280461874) + ex.Message, 0)
        End Try
    End Sub

    Public Sub clr()
        TextBox1.Text = String.Empty
    End Sub

    Public Sub updt(ByVal s As String)
        TextBox1.Text &= s
    End Sub


    Public Sub cleartn(ByVal tns As TreeNodeCollection)
        For Each tn As TreeNode In tns
            tn.BackColor = Color.White
            cleartn(tn.Nodes)
        Next
    End Sub

    Private Sub TreeView2_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView2.NodeMouseClick
        TreeView2.Parent.Select()

        mdbg.selectFile(e.Node.Name, side)
    End Sub

    ''' <summary>
    ''' Tag of the root node, or empty when the view has no nodes.
    ''' </summary>
    Public Function side() As String
        If TreeView2.Nodes.Count > 0 Then
            Return CStr(TreeView2.Nodes(0).Tag)
        Else
            Return String.Empty
        End If
    End Function

End Class
