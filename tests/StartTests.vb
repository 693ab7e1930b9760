Public Class StartTests
    Inherits Harness

    <Fact()>
    Public Sub StartListsTheFavoritesFoldersAndExitCloses()
        Start()
        Dim root As TreeNode = Form.Treeview1.Nodes(0)
        Assert.Equal(Favorites, root.Tag)
        Assert.Equal({"News", "Tech"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        Assert.Equal("Local", root.Nodes(0).Nodes(0).Text)
        Assert.Equal("3" & StringDecoder.Decode("z<56>?()t"), Form.FolderPaneSubHeader.Text)

        Form.FileExitMenu.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact()>
    Public Sub DeleteFolderAsksFirst()
        Start()
        SelectFolder("Tech")
        Dim title As String = Answer(DialogResult.No, Sub() Press(Form.Treeview1, Keys.Delete))
        Assert.True(Directory.Exists(Path.Combine(Favorites, "Tech")))
        Answer(DialogResult.Yes, Sub() Form.FolderMenuDelete.PerformClick())
        Assert.False(Directory.Exists(Path.Combine(Favorites, "Tech")))
        Assert.Equal(1, Form.Treeview1.Nodes(0).Nodes.Count)
    End Sub
End Class
