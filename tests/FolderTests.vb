''' <summary>
''' These tests work the folder tree of the Favorites directory with keys, menu items and simulated
''' drops, and check both the tree nodes and the directories on disk. Each node's Tag holds the
''' folder's full path, and the tests assert that renames and moves keep this true for the node's
''' descendants too.
''' </summary>
Public Class FolderTests
    Inherits Harness

    Private Function FolderNames(ByVal node As TreeNode) As String()
        Return node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    <Fact()>
    Public Sub NewFolderGetsTheNextFreeNumber()
        Start()
        Dim tech As TreeNode = SelectFolder("Tech")
        ' Insert creates a folder under the selected one and selects the new node.
        Press(Form.Treeview1, Keys.Insert)
        Assert.Equal(Path.Combine(Favorites, "Tech", Form.Treeview1.SelectedNode.Text), Form.Treeview1.SelectedNode.Tag)
        ' Tech is selected again before each command because creating a folder selects the new
        ' node.
        SelectFolder("Tech")
        Form.NewToolbarMenu.PerformButtonClick()
        SelectFolder("Tech")
        Form.NewFolderToolbarMenu.PerformClick()
        SelectFolder("Tech")
        Form.FolderMenuNewFolder.PerformClick()
        ' Four folders come from four routes, Insert, the split button, its drop-down item and the
        ' folder menu, and each one gets a name of its own.
        Assert.Equal(4, Directory.GetDirectories(Path.Combine(Favorites, "Tech")).Length)
        Assert.Equal(4, tech.Nodes.Count)
        Assert.Equal(4, FolderNames(tech).Distinct().Count())
    End Sub

    <Fact()>
    Public Sub OpenFolderExpandsIt()
        Start()
        Dim news As TreeNode = SelectFolder("News")
        ' The node is collapsed first so that Enter, and then the Open menu item, each have to
        ' expand it.
        news.Collapse()
        Press(Form.Treeview1, Keys.Enter)
        Assert.True(news.IsExpanded)
        news.Collapse()
        Form.FolderMenuOpen.PerformClick()
        Assert.True(news.IsExpanded)
    End Sub

    <Fact()>
    Public Sub RenameFolderMovesItAndRefusesATakenName()
        Directory.CreateDirectory(Path.Combine(Favorites, "Tech", "Old"))
        Start()
        Dim tech As TreeNode = SelectFolder("Tech")
        Press(Form.Treeview1, Keys.F2)
        ' Renaming Tech to Science moves the directory, and the Tags of the node and its child
        ' change to the new path.
        TypeLabel(Form.Treeview1, "Science")
        Assert.True(Directory.Exists(Path.Combine(Favorites, "Science")))
        Assert.False(Directory.Exists(Path.Combine(Favorites, "Tech")))
        Assert.Equal(Path.Combine(Favorites, "Science"), tech.Tag)
        Assert.Equal(Path.Combine(Favorites, "Science", "Old"), tech.Nodes(0).Tag)

        Form.FolderMenuRename.PerformClick()
        ' The rename is refused because News already exists; the dialog's title is returned by
        ' Answer.
        Dim title As String = Answer(DialogResult.OK, Sub() TypeLabel(Form.Treeview1, "News"))
        Assert.Equal("Name Already Exists", title)
        Assert.Equal("Science", tech.Text)
        Assert.True(Directory.Exists(Path.Combine(Favorites, "Science")))
    End Sub

    <Fact()>
    Public Sub DeleteFolderAsksFirst()
        Start()
        SelectFolder("Tech")
        ' Answering No leaves the folder in place, and answering Yes through the menu deletes it.
        Answer(DialogResult.No, Sub() Press(Form.Treeview1, Keys.Delete))
        Assert.True(Directory.Exists(Path.Combine(Favorites, "Tech")))
        Answer(DialogResult.Yes, Sub() Form.FolderMenuDelete.PerformClick())
        Assert.False(Directory.Exists(Path.Combine(Favorites, "Tech")))
        Assert.Equal({"News"}, FolderNames(Form.Treeview1.Nodes(0)))
    End Sub

    <Fact()>
    Public Sub DropMovesFoldersFavoritesAndFilesIntoTheFolder()
        Dim tech As String = Path.Combine(Favorites, "Tech")
        WriteFavorite(Favorites, "Search", "http://127.0.0.1/")
        Dim outside As String = WriteFavorite(Home, "Outside", "http://127.0.0.1/")
        Directory.CreateDirectory(Path.Combine(Favorites, "News", "Local", "Old"))
        Start()
        Dim techNode As TreeNode = SelectFolder("Tech")
        Dim local As TreeNode = SelectFolder("News", "Local")
        ' Dropping a tree node moves its directory and subfolders into Tech, and the moved node
        ' stays selected.
        Drop(techNode, New DataObject(local))
        Assert.True(Directory.Exists(Path.Combine(tech, "Local")))
        Assert.Equal({"Local"}, FolderNames(techNode))
        Assert.Same(local, Form.Treeview1.SelectedNode)
        Assert.Equal(Path.Combine(tech, "Local", "Old"), local.Nodes(0).Tag)

        ' With no names, the root is selected, so the list shows the root's favorite Search, which
        ' is dropped next.
        SelectFolder()
        Drop(techNode, New DataObject(Form.ListView1.Items(0)))
        Assert.True(File.Exists(Path.Combine(tech, "Search" & Extension)))
        Assert.Equal(0, Form.ListView1.Items.Count)

        ' A file dropped from outside Favorites is moved into the folder, not copied.
        Drop(techNode, New DataObject(DataFormats.FileDrop, New String() {outside}))
        Assert.True(File.Exists(Path.Combine(tech, "Outside" & Extension)))
        Assert.False(File.Exists(outside))

        WriteFavorite(Home, "Outside", "http://127.0.0.1/")
        ' A file with a name that is already taken triggers a dialog and stays where it was.
        Dim title As String = Answer(DialogResult.OK, Sub() Drop(techNode, New DataObject(DataFormats.FileDrop, New String() {outside})))
        Assert.Equal("Name Already Exists", title)
        Assert.True(File.Exists(outside))
    End Sub
End Class
