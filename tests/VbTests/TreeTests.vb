Imports PriviZo.Windows.Controls

Public Class TreeTests
    <Fact>
    Public Sub NodesAreFoundByKeyAtAnyLevel()
        Using tree As New ndTreeView()
            tree.Nodes.Add("top", "Top", 0)
            Dim child As ndTreeNode = tree.Nodes("top").ChildNodes.Add("child", "Child", 0)
            tree.Nodes.Add("other", "Other", 0)
            ' The indexer searches every level and ignores case, so CHILD finds the nested node.
            ' IndexOfKey looks only at the top level, so it gives -1 for the child and 1 for
            ' other.
            Assert.Same(child, tree.Nodes("CHILD"))
            Assert.Equal(-1, tree.Nodes.IndexOfKey("child"))
            Assert.Equal(1, tree.Nodes.IndexOfKey("other"))
            Assert.Null(tree.Nodes("missing"))
            ' Removing a parent also takes its children out of the keyed lookup, leaving other as
            ' the only top-level node.
            tree.Nodes.RemoveByKey("top")
            Assert.Null(tree.Nodes("child"))
            Assert.Equal(1, tree.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SelectingANodeRaisesTheEventAndACancelKeepsThePreviousOne()
        Using tree As New ndTreeView()
            tree.Size = New Size(180, 200)
            ' Added with True, group is shown as an ndLabel rather than as a node control, as the
            ' counts further down check.
            tree.Nodes.Add("group", "Group", True)
            Dim first As ndTreeNode = tree.Nodes.Add("first", "First", 0)
            Dim second As ndTreeNode = tree.Nodes.Add("second", "Second", 0)
            Dim chosen As New List(Of String)
            AddHandler tree.SelectedIndexChanged, Sub(s, e)
                                                      chosen.Add(e.Node.Name)
                                                      e.Cancel = (e.Node Is second)
                                                  End Sub
            ' Checking a node selects it through SelectedIndexChanged. Because the handler cancels
            ' for second, first stays selected and checked and second is left unchecked. Both
            ' names are still reported, in that order.
            first.Checked = True
            Assert.Same(first, tree.SelectedNode)
            second.Checked = True
            Assert.Same(first, tree.SelectedNode)
            Assert.True(first.Checked)
            Assert.False(second.Checked)
            Assert.Equal(New String() {"first", "second"}, chosen.ToArray())
            Assert.Equal(2, tree.Controls.OfType(Of ndTreeNode)().Count())
            Dim label As ndLabel = Assert.Single(tree.Controls.OfType(Of ndLabel)())
            ' A rebuild disposes the group's old label.
            tree.RefreshUI()
            Assert.True(label.IsDisposed)
        End Using
    End Sub
End Class
