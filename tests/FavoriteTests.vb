Imports System.Net

''' <summary>
''' Favorite tests write Internet Shortcut files with WriteFavorite and check the list view and the
''' files on disk after each action.
''' </summary>
Public Class FavoriteTests
    Inherits Harness

    Private Function ItemNames() As String()
        Return Form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' The selection is cleared first, so the named item is the only one selected; First throws if
    ''' no item has that name.
    ''' </summary>
    Private Function SelectFavorite(ByVal name As String) As ListViewItem
        Form.ListView1.SelectedItems.Clear()
        Dim item As ListViewItem = Form.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name)
        item.Selected = True
        Return item
    End Function

    <Fact()>
    Public Sub FolderListsItsFavoritesWithTheirIcons()
        Dim tech As String = Path.Combine(Favorites, "Tech")
        Dim icon As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "blank.ico")
        ' The local HttpListener serves the icon's bytes for the one request that BeginGetContext
        ' accepts, so only one download of the served icon can succeed.
        Dim port As Integer = New Random().Next(20000, 40000)
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        server.BeginGetContext(Sub(result)
                                   Dim response As HttpListenerResponse = server.EndGetContext(result).Response
                                   Dim bytes As Byte() = File.ReadAllBytes(icon)
                                   response.ContentLength64 = bytes.Length
                                   response.OutputStream.Write(bytes, 0, bytes.Length)
                                   response.Close()
                               End Sub, Nothing)
        ' There are three favorites, one with an icon file, one with a served icon and one with no
        ' icon, plus a text file that must not be listed.
        WriteFavorite(tech, "Local", "http://127.0.0.1/a", icon)
        WriteFavorite(tech, "Served", "http://127.0.0.1/b", "http://127.0.0.1:" & port & "/fav.ico")
        WriteFavorite(tech, "Plain", "http://127.0.0.1/c")
        File.WriteAllText(Path.Combine(tech, "notes.txt"), "not a favorite")
        Start()
        SelectFolder("Tech")
        ' The server is closed right after the folder is shown, so the served icon must already be
        ' fetched while the folder is being selected.
        server.Close()

        ' The count of 3 shows that notes.txt is not counted.
        Assert.Equal("3" & StringDecoder.Decode("z<;,5(3.?)t"), Form.FavoritesPaneSubHeader.Text)
        ' There are three images: index 0 is the default that Plain uses, plus one for each
        ' favorite that has an icon.
        Assert.Equal(3, Form.ListView1.SmallImageList.Images.Count)
        Dim indexes = Form.ListView1.Items.Cast(Of ListViewItem)().ToDictionary(Function(i) i.Text, Function(i) i.ImageIndex)
        Assert.Equal(0, indexes("Plain"))
        Assert.NotEqual(0, indexes("Local"))
        Assert.NotEqual(0, indexes("Served"))
        Assert.NotEqual(indexes("Local"), indexes("Served"))
        ' The downloaded icon is stored under Home in exactly one file whose name ends with the
        ' port and "_fav.ico".
        Assert.Single(Directory.GetFiles(Home, "*" & port & "_fav.ico", SearchOption.AllDirectories))
    End Sub

    <Fact()>
    Public Sub IniFileReadsTheKeyOfItsOwnSection()
        Dim file As String = Path.Combine(Home, "shortcut" & Extension)
        ' The file has a [DEFAULT] section that also holds URL, a lowercase section header padded
        ' with spaces, a lowercase key with spaces around "=", and a Title line with no "=".
        System.IO.File.WriteAllText(file, "[DEFAULT]" & vbCrLf & "URL=http://127.0.0.1/base" & vbCrLf & " [" & Section.ToLower() & "] " & vbCrLf & "url = http://127.0.0.1/page" & vbCrLf & "Title" & vbCrLf)
        Dim ini As New IniFile(file)
        ' The section and key match regardless of case and surrounding spaces, and the URL from
        ' [DEFAULT] is not read.
        Assert.Equal("http://127.0.0.1/page", ini.ReadString(Section, "URL"))
        Assert.Null(ini.ReadString(Section, IconKey))
        ' A line without "=" gives no value, and a section that is absent gives Nothing.
        Assert.Null(ini.ReadString(Section, "Title"))
        Assert.Null(ini.ReadString("Other", "URL"))
    End Sub

    <Fact()>
    Public Sub OpenFavoriteShowsItsPage()
        Dim page As String = WritePage("first", "First page")
        WriteFavorite(Path.Combine(Favorites, "Tech"), "First", page)
        Start()
        SelectFolder("Tech")
        SelectFavorite("First")
        ' ItemActivate is raised through reflection, as a double-click or Enter would raise it.
        Raise(Form.ListView1, "OnItemActivate", EventArgs.Empty)
        Assert.Equal(page, Form.AxWebBrowser1.LocationURL)
        Assert.Equal(page, Form.IEURL.ComboBox.Text)

        ' GoHome moves the browser off the page, so the later assertion shows that FavoriteOpen
        ' loaded it again.
        Form.AxWebBrowser1.GoHome()
        Form.FavoriteOpen.PerformClick()
        Assert.Equal(page, Form.AxWebBrowser1.LocationURL)
        Assert.Equal("First page", Form.Text)
    End Sub

    <Fact()>
    Public Sub RenameFavoriteRenamesItsFileAndRefusesATakenName()
        Dim tech As String = Path.Combine(Favorites, "Tech")
        WriteFavorite(tech, "One", "http://127.0.0.1/1")
        WriteFavorite(tech, "Two", "http://127.0.0.1/2")
        Start()
        SelectFolder("Tech")
        Dim item As ListViewItem = SelectFavorite("One")
        ' F2 opens the label editor that TypeLabel types into.
        Press(Form.ListView1, Keys.F2)
        TypeLabel(Form.ListView1, "First")
        Assert.True(File.Exists(Path.Combine(tech, "First" & Extension)))
        Assert.False(File.Exists(Path.Combine(tech, "One" & Extension)))
        ' The item's Tag holds the full path and follows the renamed file.
        Assert.Equal(Path.Combine(tech, "First" & Extension), item.Tag)

        SelectFavorite("First")
        Form.FavoriteRename.PerformClick()
        ' "Two" is already taken, so a dialog appears; after it is answered, both the file and the
        ' item keep the name "First".
        Answer(DialogResult.OK, Sub() TypeLabel(Form.ListView1, "Two"))
        Assert.True(File.Exists(Path.Combine(tech, "First" & Extension)))
        Assert.Equal("First", item.Text)
    End Sub

    <Fact()>
    Public Sub DeleteFavoritesRemovesTheSelectedFiles()
        Dim tech As String = Path.Combine(Favorites, "Tech")
        For Each name As String In {"One", "Two", "Three"}
            WriteFavorite(tech, name, "http://127.0.0.1/" & name)
        Next
        Start()
        SelectFolder("Tech")
        SelectFavorite("One")
        Form.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Two").Selected = True
        ' No dialog is answered here, so Delete must remove both selected files without asking.
        Press(Form.ListView1, Keys.Delete)
        Assert.Equal({"Three"}, ItemNames())
        Assert.Equal({Path.Combine(tech, "Three" & Extension)}, Directory.GetFiles(tech))

        SelectFavorite("Three")
        Form.FavoriteDelete.PerformClick()
        Assert.Empty(Directory.GetFiles(tech))
    End Sub

    <Fact()>
    Public Sub AddFavoriteSavesThePageForTheListToOpen()
        Dim page As String = WritePage("added", "Added page")
        Start()
        SelectFolder("Tech")
        Form.IEURL.ComboBox.Text = page
        Form.GoButton.PerformClick()
        Form.IEAddFavorite.PerformClick()
        ' The new file takes its name from the page title, and it is saved in the selected folder.
        Dim saved As String = Path.Combine(Favorites, "Tech", "Added page" & Extension)
        Assert.True(File.Exists(saved))
        Assert.Equal({"Added page"}, ItemNames())

        ' Going home and switching folders away and back lists Tech again, so the item and the URL
        ' it opens must come from the saved file.
        Form.AxWebBrowser1.GoHome()
        SelectFolder("News")
        SelectFolder("Tech")
        SelectFavorite("Added page")
        Form.FavoriteOpen.PerformClick()
        Assert.Equal(page, Form.AxWebBrowser1.LocationURL)
    End Sub
End Class
