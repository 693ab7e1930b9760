''' <summary>
''' Starts the form through the inherited harness, then checks the initial favorites tree, folder
''' header text and selection, and that the exit menu disposes the window.
''' </summary>
Public Class StartTests
    Inherits Harness

    <Fact()>
    Public Sub StartListsTheFavoritesFolders()
        Start()
        Dim root As TreeNode = Form.Treeview1.Nodes(0)
        Assert.Equal(Favorites, root.Tag)
        ' Only the root's direct children are compared, in order.
        Assert.Equal({"News", "Tech"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        Assert.Equal("Local", root.Nodes(0).Nodes(0).Text)
        Assert.Equal("3" & StringDecoder.Decode("z<56>?()t"), Form.FolderPaneSubHeader.Text)
        Assert.Same(root, Form.Treeview1.SelectedNode)
    End Sub

    <Fact()>
    Public Sub ExitClosesTheWindow()
        Start()
        Form.FileExitMenu.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub
End Class
