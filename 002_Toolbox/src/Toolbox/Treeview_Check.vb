' Keeps the check boxes in a TreeView consistent. Checking or unchecking a node gives all its
' descendants the same state, and unchecking also clears each checked ancestor up to the first
' unchecked one. A shared helper collects every checked node of a tree, at any depth.
Namespace Toolbox
Public Class Treeview_Check
    Implements IDisposable

    Shared Function AllSelectedNodes(ByVal tree As TreeView) As List(Of TreeNode)
        Dim t = New List(Of TreeNode)
        AllSelectedNodes(tree.Nodes, t)
        Return t
    End Function

    ''' <summary>
    ''' Walks the tree depth-first and adds each node before its children, so the list follows the
    ''' tree's top-to-bottom order.
    ''' </summary>
    Private Shared Sub AllSelectedNodes(ByVal nodes As TreeNodeCollection, ByVal selectedNodes As List(Of TreeNode))
        For Each n As TreeNode In nodes
            If n.Checked Then
                selectedNodes.Add(n)
            End If
            AllSelectedNodes(n.Nodes, selectedNodes)
        Next
    End Sub
    Private mTreeView As TreeView
    Public ReadOnly Property TreeView As TreeView
        Get
            Return mTreeView
        End Get
    End Property
    Sub New(ByVal tree As TreeView)
        mTreeView = tree
        AddHandler mTreeView.AfterCheck, AddressOf TreeView_After_Check
    End Sub

    Dim UpdatingChecks As Boolean

    Private Sub TreeView_After_Check(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' The Checked assignments below fire AfterCheck again. The flag makes those nested calls
        ' return, so a single walk handles the whole change.
        If UpdatingChecks Then Exit Sub
        UpdatingChecks = True
        treeview_Check_Subs(e.Node)
        UpdatingChecks = False
    End Sub
    Private Sub treeview_Check_Subs(ByVal pParentNode As TreeNode)
        For Each lNode As TreeNode In pParentNode.Nodes
            lNode.Checked = pParentNode.Checked
            treeview_Check_Subs(lNode)
        Next

        ' Checking a node never checks its parent. For example, with A, B under A and C under B
        ' all checked, unchecking C unchecks B and then A.
        If pParentNode.Checked = False Then
            pParentNode = pParentNode.Parent
            Do While pParentNode IsNot Nothing
                If pParentNode.Checked = True Then
                    pParentNode.Checked = False
                    pParentNode = pParentNode.Parent
                Else
                    Exit Do
                End If
            Loop
        End If

    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    RemoveHandler mTreeView.AfterCheck, AddressOf TreeView_After_Check
                Catch
                End Try
                mTreeView = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
#End Region

End Class
End Namespace
