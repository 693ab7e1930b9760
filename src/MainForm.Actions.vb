Option Strict Off
Option Explicit On 

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Variables/Declarations"
    Friend WithEvents stbMain As System.Windows.Forms.StatusBar
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents FolderMenuOpen As TD.SandBar.MenuButtonItem
    Friend WithEvents FolderMenuNewFolder As TD.SandBar.MenuButtonItem
    Friend WithEvents FolderMenuDelete As TD.SandBar.MenuButtonItem
    Friend WithEvents FolderMenuRename As TD.SandBar.MenuButtonItem

    ''' <summary>
    ''' Each command below wraps one action; SetEnabled on it greys or enables every menu item and
    ''' toolbar button bound to it in BindShortcuts, and key bindings check it before running.
    ''' </summary>
    Dim _openFolderShortcut As ToggleCommand
    Dim _newFolderShortcut As ToggleCommand
    Dim _renameFolderShortcut As ToggleCommand
    Dim _deleteFolderShortcut As ToggleCommand
    Dim _renameFavoriteShortcut As ToggleCommand
    Dim _deleteFavoriteShortcut As ToggleCommand
    Dim _goShortcut As ToggleCommand
    Dim _stopShortcut As ToggleCommand
    Dim _refreshShortcut As ToggleCommand
    Dim _homeShortcut As ToggleCommand
    Dim _addFavoriteShortcut As ToggleCommand
    Dim _forwardShortcut As ToggleCommand
    Dim _backShortcut As ToggleCommand
    Dim _fullscreenShortcut As ToggleCommand
    Dim _searchShortcut As ToggleCommand
    Dim _foldersPaneShortcut As ToggleCommand
    Dim _exitShortcut As ToggleCommand
    Dim _helpAboutShortcut As ToggleCommand
    ''' <summary>
    ''' Read in HandleFormClosing: the user session is reset on close only while this is True.
    ''' </summary>
    Dim _saveOnClose As Boolean

    ' drag and drop stuff
    Dim _draggedNode As TreeNode
#End Region

#Region "Shortcuts"
    ''' <summary>
    ''' Creates every command and wires it to its keys and items; it must run before any SetEnabled
    ''' call on these fields, which are Nothing until then. A command bound to several places, such
    ''' as New Folder with a key, two menu items and a drop-down, keeps all of them in step.
    ''' </summary>
    Private Sub BindShortcuts()
        _newFolderShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf CreateFolder))
        ' Key bindings are per control: Delete and F2 run folder commands while the tree gets the
        ' key and favorite commands while the list gets it, and a handled key sets e.Handled so
        ' the control does not act on it as well.
        KeyBinding.Bind(Keys.Insert, Treeview1, _newFolderShortcut)
        MenuButtonItemBinding.Bind(FolderMenuNewFolder, _newFolderShortcut)
        MenuButtonItemBinding.Bind(NewFolderToolbarMenu, _newFolderShortcut)
        DropDownMenuItemBinding.Bind(NewToolbarMenu, _newFolderShortcut)
        _openFolderShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf OpenFolderAction))
        KeyBinding.Bind(Keys.Enter, Treeview1, _openFolderShortcut)
        MenuButtonItemBinding.Bind(FolderMenuOpen, _openFolderShortcut)
        _deleteFolderShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf DeleteFolder))
        KeyBinding.Bind(Keys.Delete, Treeview1, _deleteFolderShortcut)
        MenuButtonItemBinding.Bind(FolderMenuDelete, _deleteFolderShortcut)
        _renameFolderShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf RenameFolder))
        KeyBinding.Bind(Keys.F2, Treeview1, _renameFolderShortcut)
        MenuButtonItemBinding.Bind(FolderMenuRename, _renameFolderShortcut)
        _deleteFavoriteShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf DeleteFavorites))
        KeyBinding.Bind(Keys.Delete, ListView1, _deleteFavoriteShortcut)
        MenuButtonItemBinding.Bind(FavoriteDelete, _deleteFavoriteShortcut)
        _renameFavoriteShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf RenameFavorite))
        KeyBinding.Bind(Keys.F2, ListView1, _renameFavoriteShortcut)
        MenuButtonItemBinding.Bind(FavoriteRename, _renameFavoriteShortcut)
        _fullscreenShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf ToggleFullscreen))
        KeyBinding.Bind(Keys.F11, Me, _fullscreenShortcut)
        _goShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf NavigateToAddress))
        ButtonItemBinding.Bind(GoButton, _goShortcut)
        _addFavoriteShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf AddFavorite))
        ButtonItemBinding.Bind(IEAddFavorite, _addFavoriteShortcut)
        _stopShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf StopNavigation))
        ButtonItemBinding.Bind(IEStop, _stopShortcut)
        _refreshShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf RefreshPage))
        KeyBinding.Bind(Keys.F5, Me, _refreshShortcut)
        ButtonItemBinding.Bind(IERefresh, _refreshShortcut)
        _homeShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf GoHomePage))
        ButtonItemBinding.Bind(IEHome, _homeShortcut)
        _forwardShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf GoForward))
        ButtonItemBinding.Bind(IEForward, _forwardShortcut)
        _backShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf GoBack))
        ButtonItemBinding.Bind(IEBack, _backShortcut)
        _searchShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf FocusBrowser))
        ButtonItemBinding.Bind(IESearch, _searchShortcut)
        _foldersPaneShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf ToggleFoldersPane))
        MenuButtonItemBinding.Bind(FoldersPaneMenu, _foldersPaneShortcut)
        _exitShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf ExitApplication))
        MenuButtonItemBinding.Bind(FileExitMenu, _exitShortcut)
        _helpAboutShortcut = New ToggleCommand(New ToggleCommand.CommandAction(AddressOf ShowAboutDialog))
        MenuButtonItemBinding.Bind(HelpAboutMenu, _helpAboutShortcut)
    End Sub
#End Region

    Private Sub HandleFormLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The form stays hidden with a wait cursor while the tree is filled and the browser set
        ' up; the cursor is restored at the end of this handler.
        Me.Visible = False
        Me.Cursor = Cursors.WaitCursor

        ' shortcut keys
        BindShortcuts()

        'assign directory
        Dim myDir As String
        myDir = Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
        ' GetFolderPath returns an empty string when the special folder is not available; the
        ' fallback folder is then made under the Personal folder, and CreateDirectory does nothing
        ' if it already exists.
        If myDir = "" Then
            ' no Favorites folder named by the system: keep one in the user's home
            myDir = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), StringDecoder.Decode(ChrW(&H1C) & ";,5(3.?)"))).FullName
        End If

        ' Every tree node keeps its full directory path in Tag, and the text is only a label; the
        ' root shows the same encoded name used for the fallback folder, whichever folder it
        ' points at.
        Dim rootNode As TreeNode = Treeview1.Nodes.Add(StringDecoder.Decode(ChrW(&H1C) & ";,5(3.?)"))
        rootNode.Tag = myDir
        rootNode.ImageIndex = 1
        rootNode.SelectedImageIndex = 1

        ' Gets the number of folders under the root, not counting the root: a root holding A,
        ' which holds A1, and B gives 3.
        Dim count As Integer = AddSubfolders(rootNode, myDir)

        rootNode.Expand()
        rootNode.EnsureVisible()
        Treeview1.SelectedNode = rootNode

        Treeview1.HideSelection = False
        FolderPaneSubHeader.Text = count.ToString & StringDecoder.Decode("z<56>?()t")

        'make the url textbox listen for the enter key press
        AddHandler IEURL.ComboBox.KeyUp, AddressOf Me.SuppressEnterKey
        ' The URL combo box gets three key handlers; KeyDown is the one wired to navigation.
        AddHandler IEURL.ComboBox.KeyDown, AddressOf Me.NavigateOnEnter
        AddHandler IEURL.ComboBox.KeyPress, AddressOf Me.SuppressEnterKeyPress

        ' --- HACK: i cant seem to get sandBar to repaint and align properly.
        '           changing the width of the form by a fraction (won't be visible)
        '           seems to do the trick...
        Me.Width = Me.Width + 1
        ' ---

        'set initial state of toolbar commands
        _backShortcut.SetEnabled(False)
        ' EnabledChanged greys the bound toolbar buttons at once; Home is already enabled by
        ' default, so its SetEnabled(True) raises no event.
        _forwardShortcut.SetEnabled(False)
        _stopShortcut.SetEnabled(False)
        _refreshShortcut.SetEnabled(False)
        _homeShortcut.SetEnabled(True)

        AxWebBrowser1.EndInit()

        AxWebBrowser1.RegisterAsBrowser = True    ' so we can be notified of events
        AxWebBrowser1.RegisterAsDropTarget = True   ' enable drag/drop files

        AxWebBrowser1.Silent = False

        AxWebBrowser1.GoHome()

        Dim vaEmpty As Object = Nothing
        ' GoHome starts the first navigation; ExecWB with UPDATECOMMANDS and no prompt asks the
        ' browser to refresh its command state, with one empty object passed for both the in and
        ' out arguments.
        AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_UPDATECOMMANDS, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, vaEmpty, vaEmpty)

        Me.Cursor = Cursors.Default

    End Sub

#Region "Load TreeView"
    ''' <summary>
    ''' Depth-first walk: each subfolder becomes a child node tagged with its path and is filled by
    ''' the recursive call before the next sibling, so the result counts every folder below dir at
    ''' all depths. An unreadable folder makes GetDirectories throw, and the exception leaves this
    ''' method.
    ''' </summary>
    Private Function AddSubfolders(ByVal pnode As TreeNode, ByVal dir As String) As Integer
        ' Get all the subfolders inside this folder
        ' use the recursive approach and add subfolders to the
        ' children collection of the parent node
        Dim count As Integer
        Dim subdir As String
        For Each subdir In System.IO.Directory.GetDirectories(dir)
            Dim newnode As TreeNode = pnode.Nodes.Add(System.IO.Path.GetFileName(subdir))
            newnode.Tag = subdir
            count += 1
            count += AddSubfolders(newnode, subdir)
        Next subdir
        Return count
    End Function

    ''' <summary>
    ''' Rebuilds each descendant's Tag from its parent's new Tag plus its own last path segment,
    ''' top-down, so the parent must already hold its new path. Example: parent now tagged R\News,
    ''' child tagged R\Old\Sports becomes R\News\Sports.
    ''' </summary>
    Private Sub UpdateSubfolderTags(ByVal pnode As TreeNode)
        ' point the subfolder nodes at their paths under the moved or renamed folder
        Dim node As TreeNode
        For Each node In pnode.Nodes
            node.Tag = CStr(pnode.Tag) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(CStr(node.Tag))
            UpdateSubfolderTags(node)
        Next node
    End Sub
#End Region

#Region "Node Shortcuts"
    ''' <summary>
    ''' Enter on a folder only expands it; its favorites are listed by HandleFolderSelected when the
    ''' selection changes.
    ''' </summary>
    Private Sub OpenFolderAction()
        If Not Treeview1.SelectedNode Is Nothing Then
            Treeview1.SelectedNode.Expand()
        End If
    End Sub

    ''' <summary>
    ''' Needs a selected node; HandleFolderSelected disables this command when the selection is
    ''' Nothing. The node is added first with the base name and gets its final text and path once a
    ''' free name is found.
    ''' </summary>
    Private Sub CreateFolder()

        ' Get a unique numbered folder
        Dim count As Integer = 2
        Dim NewNode As TreeNode = Treeview1.SelectedNode.Nodes.Add(StringDecoder.Decode(ChrW(&H14) & "?-z" & ChrW(&H1C) & "56>?("))
        Dim BaseAddress As String = CStr(Treeview1.SelectedNode.Tag) & System.IO.Path.DirectorySeparatorChar & StringDecoder.Decode(ChrW(&H14) & "?-z" & ChrW(&H1C) & "56>?(")
        Dim NewAddress As String = BaseAddress
        ' Tries the base name, then the base name with the counter wrapped in decoded text,
        ' starting at 2: if the base and the 2 variant both exist, the folder gets the 3 variant.
        While System.IO.Directory.Exists(NewAddress)
            NewAddress = BaseAddress & StringDecoder.Decode("zr") & CStr(count) & StringDecoder.Decode("s")
            count += 1
        End While
        System.IO.Directory.CreateDirectory(NewAddress)
        NewNode.Tag = NewAddress
        NewNode.Text = System.IO.Path.GetFileName(NewAddress)
        Treeview1.SelectedNode = NewNode
        ' Starts label editing; when the user commits a new name, HandleNodeLabelEdit renames the
        ' directory on disk.
        NewNode.BeginEdit()
    End Sub

    Private Sub RenameFolder()
        If Not Treeview1.SelectedNode Is Nothing Then
            Treeview1.SelectedNode.BeginEdit()
        End If
    End Sub

    Private Sub DeleteFolder()
        ' Delete the selected node if one is selected
        If Not Treeview1.SelectedNode Is Nothing Then
            Dim response As Integer = MsgBox(Treeview1.SelectedNode.Text & " Confirm Delete", _
                MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, DeleteConfirmationTitle)
            If response = MsgBoxResult.Yes Then
                ' Delete the folder on the
                ' file system.
                System.IO.Directory.Delete(CStr(Treeview1.SelectedNode.Tag), True)
                Treeview1.SelectedNode.Remove()
            End If
        End If
    End Sub

    Private Sub FolderActionPlaceholder()

    End Sub

    Private Sub FavoriteActionPlaceholder()

    End Sub

    Private Sub ToolbarActionPlaceholder()

    End Sub

#End Region

#Region "Favorites Shortcuts"
    ''' <summary>
    ''' Acts only when exactly one favorite is selected; the file is read as an INI file and the URL
    ''' key of the decoded section is taken, the same encoded section name AddFavorite writes.
    ''' </summary>
    Private Sub OpenFavorite()
        If ListView1.SelectedItems.Count = 1 Then
            Dim location As String = CStr(ListView1.SelectedItems(0).Tag)

            Dim Favourite As IniFile = New IniFile(location)

            Dim URL As String = Favourite.ReadString(StringDecoder.Decode(ChrW(&H13) & "4.?(4?." & ChrW(9) & "25(.9/."), "URL")
            If Not URL Is Nothing Then
                ' Items.Add returns the new entry's index, so selecting it shows the URL in the
                ' address box; every open adds another entry, even for a URL already listed.
                IEURL.ComboBox.SelectedIndex = IEURL.ComboBox.Items.Add(URL)
                AxWebBrowser1.Navigate(URL)
            Else
                ' A file without that key clears the first status panel and navigates nowhere.
                stbMain.Panels(0).Text = ""
            End If
            Favourite = Nothing
        End If
    End Sub

    Private Sub ListActionPlaceholder()

    End Sub

    Private Sub RenameFavorite()
        If ListView1.SelectedItems.Count = 1 Then
            ListView1.SelectedItems(0).BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Deletes each selected favorite file from disk with no confirmation, then drops its item;
    ''' removal comes after the delete, so an item whose File.Delete throws stays listed.
    ''' </summary>
    Private Sub DeleteFavorites()
        'deletes selected favourites
        If ListView1.SelectedItems.Count > 0 Then
            Dim item As ListViewItem
            For Each item In ListView1.SelectedItems
                'delete file
                System.IO.File.Delete(CStr(item.Tag))

                'remove from listview
                item.Remove()
            Next item
        End If
    End Sub
#End Region

#Region "Menu Shortcuts"
    Private Sub DropDownBinder()

    End Sub

    Private Sub FolderMenuPlaceholder()

    End Sub

    Private Sub BrowserActionPlaceholder()

    End Sub

#End Region

    ''' <summary>
    ''' The border style alone tells the state: None means full screen. Leaving full screen always
    ''' restores a Normal window, so a window that was maximized before comes back unmaximized.
    ''' </summary>
    Private Sub ToggleFullscreen()
        ' the border tells full screen: Mono does not report a maximized window state
        If (FormBorderStyle <> FormBorderStyle.None) Then
            FormBorderStyle = FormBorderStyle.None
            Me.WindowState = FormWindowState.Maximized
        Else
            FormBorderStyle = FormBorderStyle.Sizable
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub

#Region "Internet Explorer Toolbar"
    ''' <summary>
    ''' A failed forward move disables the Forward command and with it the bound button; this method
    ''' never enables it again, and GoBack below does the same for Back.
    ''' </summary>
    Private Sub GoForward()
        Try
            AxWebBrowser1.GoForward()
        Catch ex As Exception
            ' this exception trapping should not be neccessary
            _forwardShortcut.SetEnabled(False)
        End Try
    End Sub

    Private Sub GoBack()
        Try
            AxWebBrowser1.GoBack()
        Catch ex As Exception
            'this exception trapping should not be neccessary
            _backShortcut.SetEnabled(False)
        End Try
    End Sub

    Private Sub StopNavigation()
        AxWebBrowser1.Stop()
    End Sub

    ''' <summary>
    ''' A failed refresh disables Refresh, which greys its toolbar button and makes its F5 binding
    ''' skip the action.
    ''' </summary>
    Private Sub RefreshPage()
        Try
            AxWebBrowser1.CtlRefresh()
        Catch ex As Exception
            ' this exception trapping is neccessary when refreshing a document which
            ' has been newly added to the favourites
            _refreshShortcut.SetEnabled(False)
        End Try
    End Sub

    Private Sub GoHomePage()
        Try
            AxWebBrowser1.GoHome()
        Catch ex As Exception
            ' Home is disabled after a failure the same way Back, Forward and Refresh are.
            _homeShortcut.SetEnabled(False)
        End Try
    End Sub

    ''' <summary>
    ''' Navigates to whatever text is in the address box, passed as it stands.
    ''' </summary>
    Private Sub NavigateToAddress()
        AxWebBrowser1.Navigate(IEURL.ComboBox.Text)
    End Sub

    Private Sub FocusBrowser()
        ' steal focus from toolbar
        AxWebBrowser1.Focus()
        ' SendKeys sends to the window that has focus, so the browser is focused first to receive
        ' the decoded keystroke.
        SendKeys.Send(StringDecoder.Decode(ChrW(4) & "<"))
    End Sub

    ''' <summary>
    ''' Saves the current page as a shortcut file in the selected folder; the page title becomes the
    ''' file name after three decoded characters, and then the system's invalid path characters, are
    ''' replaced with a decoded substitute.
    ''' </summary>
    Private Sub AddFavorite()
        If Not Treeview1.SelectedNode Is Nothing Then
            Dim FavName As String
            Dim FavPath As String = CStr(Treeview1.SelectedNode.Tag)
            FavName = Replace(Replace(Replace(AxWebBrowser1.LocationName, StringDecoder.Decode("`"), StringDecoder.Decode(ChrW(5))), StringDecoder.Decode("u"), StringDecoder.Decode(ChrW(5))), StringDecoder.Decode(ChrW(6)), StringDecoder.Decode(ChrW(5)))

            ' strip invalid path chars
            For Each InvalidChar As Char In System.IO.Path.InvalidPathChars
                ' The loop stops at the first NUL in the invalid-character list, so characters
                ' listed after it are not replaced.
                If InvalidChar = ChrW(0) Then Exit For
                FavName = Replace(FavName, CStr(InvalidChar), StringDecoder.Decode(ChrW(5)))
            Next

            FavPath = FavPath & System.IO.Path.DirectorySeparatorChar & FavName & StringDecoder.Decode("t/(6")
            ' An existing file with the same name is never overwritten; an empty message box is
            ' shown instead.
            If Not System.IO.File.Exists(FavPath) Then
                Dim FileNumber As Integer = FreeFile()
                ' Print adds no line end of its own, so any separation between entries comes from
                ' the decoded pieces written with them. The file holds a DEFAULT section with
                ' BASEURL and the decoded section with URL, which OpenFavorite reads back through
                ' IniFile.
                FileOpen(FileNumber, FavPath, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
                Print(FileNumber, "[DEFAULT]" & StringDecoder.Decode("WP") & "BASEURL=")
                Print(FileNumber, AxWebBrowser1.LocationURL & StringDecoder.Decode("WP"))
                Print(FileNumber, "[" & StringDecoder.Decode(ChrW(&H13) & "4.?(4?." & ChrW(9) & "25(.9/.") & "]" & StringDecoder.Decode("WP") & "URL=")
                Print(FileNumber, AxWebBrowser1.LocationURL)
                FileClose(FileNumber)

                ' The new item goes straight into the list with today's short date, tagged with
                ' its file path like the items HandleFolderSelected loads; the old selection is
                ' cleared so only this item ends up selected.
                Dim Item As ListViewItem = ListView1.Items.Add(FavName)
                Item.SubItems.Add(Now.ToShortDateString())
                Item.Tag = FavPath
                ListView1.SelectedItems.Clear()
                Item.EnsureVisible()
                Item.Selected = True
            Else
                MsgBox("")
            End If
        End If
    End Sub
#End Region

#Region "View Menu"
    ''' <summary>
    ''' The menu check is the single state: it drives both the pane's visibility and whether its
    ''' splitter works.
    ''' </summary>
    Private Sub ToggleFoldersPane()
        FoldersPaneMenu.Checked = Not FoldersPaneMenu.Checked
        LeftPanel.Visible = FoldersPaneMenu.Checked
        LeftSplitter.Enabled = FoldersPaneMenu.Checked
    End Sub
#End Region

#Region "Help Menu"

    ''' <summary>
    ''' ShowDialog blocks until the box closes and centers it on this form; a form shown modally is
    ''' not disposed on close, so Dispose is called here.
    ''' </summary>
    Private Sub ShowAboutDialog()
        Dim aboutBox As AboutForm = New AboutForm()

        aboutBox.Visible = False
        aboutBox.ShowDialog(Me)
        aboutBox.Dispose()
    End Sub

#End Region

#Region "Exit Menu"
    Private Sub ExitApplication()
        ' Close raises Closing, so HandleFormClosing still runs on this path.
        Me.Close()
    End Sub

#End Region

#Region "Class_Terminate"
    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Resets the shared user session only when _saveOnClose is True and GetInstance returns an
        ' object.
        If Not UserSession.GetInstance Is Nothing AndAlso _saveOnClose Then
            UserSession.GetInstance.Reset()
        End If
    End Sub
#End Region

#Region "Treeview_MouseUp"
    Private Sub HandleTreeMouseEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Treeview1.MouseUp

    End Sub
#End Region

#Region "Treeview_AfterLabelEdit"
    Private Sub HandleNodeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles Treeview1.AfterLabelEdit

        ' e.Label is Nothing when editing ends without a change, and then nothing is renamed.
        If Not e.Label Is Nothing Then

            Dim NewPath As String = CStr(e.Node.Tag)
            ' Swaps the last path segment for the new label: Tag X\Links\Old with label New gives
            ' X\Links\New. The directory is moved, the node's Tag updated, then its descendants'
            ' Tags rebuilt by UpdateSubfolderTags.
            NewPath = NewPath.Substring(0, NewPath.Length - System.IO.Path.GetFileName(NewPath).Length) + e.Label
            ' If the target already exists, including when the label repeats the old name, the
            ' edit is cancelled and the node keeps its old text.
            If (Not System.IO.Directory.Exists(NewPath)) Then

                System.IO.Directory.Move(CStr(e.Node.Tag), NewPath)
                e.Node.Tag = NewPath
                UpdateSubfolderTags(e.Node)

            Else

                MsgBox(System.IO.Path.GetFileName(CStr(e.Node.Tag)) & " Already exists. Choose a different name", _
                    MsgBoxStyle.Critical, FolderAlreadyExistsTitle)
                e.CancelEdit = True

            End If
        Else
            Exit Sub
        End If
    End Sub
#End Region

#Region "Treeview_AfterSelect"
    ''' <summary>
    ''' Runs on each selection: toggles New Folder, then rebuilds the favorites list and its image
    ''' list from the folder's files on disk.
    ''' </summary>
    Private Sub HandleFolderSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Treeview1.AfterSelect
        If Treeview1.SelectedNode Is Nothing Then
            _newFolderShortcut.SetEnabled(False)
            Exit Sub
        Else
            _newFolderShortcut.SetEnabled(True)
        End If

        Dim FolderPath As String
        FolderPath = CStr(Treeview1.SelectedNode.Tag)

        ' Erase the current contents of the ListView
        ListView1.Items.Clear()
        ' Image 0 is always the default book icon; each favorite whose icon loads appends one more
        ' image, so image indices follow load order.
        ListView1.SmallImageList.Images.Clear()
        Dim bookIcon As New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(DefaultIconFileText))
        ListView1.SmallImageList.Images.Add(bookIcon)  ' imageindex = 0

        Dim Count As Integer = 0

        ' Icons are cached under the Personal folder, in a folder named by ApplicationName plus a
        ' decoded subfolder, made on first use.
        Dim IconCachePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & System.IO.Path.DirectorySeparatorChar & ApplicationName & System.IO.Path.DirectorySeparatorChar & StringDecoder.Decode(ChrW(&H13) & "954)")
        If Not System.IO.Directory.Exists(IconCachePath) Then
            System.IO.Directory.CreateDirectory(IconCachePath)
        End If

        ' Add the favorites that are located in the
        ' selected node of the TreeView control.
        If Not FolderPath Is Nothing AndAlso System.IO.Directory.Exists(FolderPath) Then
            ' Only files ending in FavoriteExtension are listed; each becomes an item whether or
            ' not its URL and icon load.
            For Each Address As String In System.IO.Directory.GetFiles(FolderPath, "*" & FavoriteExtension)

                Dim FileNameText As String = System.IO.Path.GetFileName(Address)
                ' Drops the last four characters, the length of a dot and a three-letter
                ' extension.
                FileNameText = FileNameText.Substring(0, (FileNameText.Length - 4))


                ' name a file/image/icon based on url
                Dim IconPath As String
                Dim Favourite As IniFile = New IniFile(Address)
                ' Reads a key from the same decoded section AddFavorite writes; when it is
                ' missing, URL is Nothing and the item gets the default icon.
                Dim URL As String = Favourite.ReadString(StringDecoder.Decode(ChrW(&H13) & "4.?(4?." & ChrW(9) & "25(.9/."), StringDecoder.Decode(ChrW(&H13) & "954" & ChrW(&H1C) & "36?"))

                If Not URL Is Nothing Then
                    ' The cache file name is built from the lower-cased URL: a scheme prefix is
                    ' cut, a decoded piece replaced, and invalid path characters, colons and
                    ' slashes swapped out, so each URL maps to one flat file name in the cache
                    ' folder.
                    Dim IconPathText As String = URL.ToLower

                    ' strip the leading url scheme
                    If IconPathText.IndexOf(StringDecoder.Decode("2..*`uu")) > -1 Then
                        ' The decoded marker may match anywhere in the text, while the cut always
                        ' takes the first 7 or 8 characters.
                        IconPathText = IconPathText.Substring(7)
                    ElseIf IconPathText.IndexOf(StringDecoder.Decode("2..*)`uu")) > -1 Then
                        IconPathText = IconPathText.Substring(8)
                    End If
                    ' strip leading url specification
                    If IconPathText.IndexOf(StringDecoder.Decode("u<;,3954t")) > -1 Then
                        IconPathText = IconPathText.Replace(StringDecoder.Decode("u<;,3954t"), StringDecoder.Decode("t"))
                    End If

                    ' strip invalid path chars
                    For Each InvalidChar As Char In System.IO.Path.InvalidPathChars
                        If IconPathText.IndexOf(InvalidChar) > -1 Then IconPathText = IconPathText.Replace(InvalidChar, "_"c)
                    Next

                    ' strip colon
                    If IconPathText.IndexOf(":"c) > -1 Then
                        IconPathText = IconPathText.Replace(":"c, "_"c)
                    End If

                    ' strip slash
                    If IconPathText.IndexOf("/"c) > -1 Then
                        IconPathText = IconPathText.Replace(StringDecoder.Decode("u"), StringDecoder.Decode(ChrW(5)))
                    End If

                    IconPath = IconCachePath & System.IO.Path.DirectorySeparatorChar & IconPathText

                    ' if the file icon was cached
                    If System.IO.File.Exists(IconPath) Then
                        'add the icon to the iconListView on the form

                        Dim myIcon As Icon = New Icon(IconPath)
                        Try
                            ' A cached icon is used without any network access.
                            ListView1.SmallImageList.Images.Add(myIcon)
                            myIcon.Dispose()
                        Catch ex As System.Exception
                            ' Setting URL to Nothing marks a failure, which later gives the item
                            ' image 0 instead of the last image.
                            URL = Nothing
                            System.Diagnostics.Debugger.Break()
                        End Try
                    Else


                        Try
                            Dim favico As Icon

                            ' download the icon and cache it
                            If URL.Substring(0, 4).ToLower = StringDecoder.Decode("2..*") Then
                                favico = New Icon(New System.IO.MemoryStream(Me.DownloadBytes(URL)))
                                If Not favico Is Nothing Then
                                    ' CreateNew throws if the cache file already exists, and that
                                    ' exception goes to the general handler below.
                                    Dim FileStream As New System.IO.FileStream(IconPath, IO.FileMode.CreateNew)
                                    favico.Save(FileStream)
                                    FileStream.Close()
                                End If
                            Else
                                favico = New Icon(URL)
                            End If

                            If Not favico Is Nothing Then
                                'add the icon to the iconListView on the form
                                ListView1.SmallImageList.Images.Add(favico)
                                favico.Dispose()
                            Else
                                URL = Nothing
                            End If
                        Catch ex1 As System.Net.WebException
                            ' ignore bad url exceptions
                            URL = Nothing

                        Catch ex2 As ArgumentException
                            ' the parameter is incorrect
                            URL = Nothing

                        Catch exx As Exception
                            ' Every failure branch leaves URL as Nothing, so the item falls back
                            ' to image 0.
                            URL = Nothing
                            System.Diagnostics.Debugger.Break()
                        End Try

                    End If
                End If
                Favourite = Nothing


                Dim Item As ListViewItem = ListView1.Items.Add(FileNameText)
                Item.Tag = Address
                If Not URL Is Nothing Then
                    ' The image just appended is the last one, so Count - 1 is its index: with the
                    ' book icon at 0 and two earlier favorites with icons, this item gets 3.
                    Item.ImageIndex = ListView1.SmallImageList.Images.Count - 1
                Else
                    Item.ImageIndex = 0
                End If
                Count += 1


            Next Address
        End If
        ' Shows how many favorites this folder listed, followed by a decoded label.
        FavoritesPaneSubHeader.Text = Count.ToString & StringDecoder.Decode("z<;,5(3.?)t")
    End Sub

    ''' <summary>
    ''' Returns the whole response body. Creating the request or getting the response can throw,
    ''' including WebException for an HTTP error, before the Try; the Finally closes only a response
    ''' that was obtained.
    ''' </summary>
    Public Function DownloadBytes(ByVal url$) As Byte()

        Dim prq As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
        Dim prs As System.Net.HttpWebResponse = CType(prq.GetResponse(), System.Net.HttpWebResponse)
        Try
            Dim prp As System.IO.Stream = prs.GetResponseStream
            Dim brp As New System.IO.BinaryReader(prp)
            ' ContentLength is -1 when the reply has no Content-Length header, which picks the
            ' copy-to-end branch; otherwise that many bytes are read, fewer if the stream ends
            ' early.
            Dim contentLength As Long = prs.ContentLength
            Dim bytes() As Byte
            If contentLength >= 0 Then
                bytes = brp.ReadBytes(CInt(contentLength))
            Else
                ' no Content-Length (a chunked reply): read to the end
                Dim rest As New System.IO.MemoryStream()
                prp.CopyTo(rest)
                bytes = rest.ToArray()
            End If
            DownloadBytes = bytes
        Finally
            prs.Close()
        End Try
    End Function
#End Region

#Region "Treeview_BeforeExpand"
    Private Sub HandleFolderExpanding(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Treeview1.BeforeExpand

    End Sub
#End Region

#Region "Treeview_DragDrop"
    ''' <summary>
    ''' Handles three kinds of drop on a folder: a dragged tree node moves the folder, files from
    ''' outside are moved into it, and a dragged list item moves favorite files. A drop that lands
    ''' on no node only gets the cleanup at the end.
    ''' </summary>
    Private Sub HandleDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Treeview1.DragDrop

        Dim cn As TreeNode

        Try
            ' Calculate the location where the drop occured
            Dim targetPosition As Point = New Point(e.X, e.Y)
            ' Map the drop location to a client coordinate
            targetPosition = Treeview1.PointToClient(targetPosition)
            ' Retrieve the node where the drop occured
            cn = Treeview1.GetNodeAt(targetPosition)

            If Not cn Is Nothing Then

                'treeview node was moved
                If e.Data.GetDataPresent(GetType(TreeNode)) Then

                    Dim sourceNode As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
                    ' The directory moves on disk first; only then is the node detached, retagged
                    ' and its subtree fixed before it joins the target. Example: source R\A\B
                    ' dropped on R\C becomes R\C\B.
                    System.IO.Directory.Move(CStr(sourceNode.Tag), CStr(cn.Tag) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(CStr(sourceNode.Tag)))
                    sourceNode.Remove()
                    sourceNode.Tag = CStr(cn.Tag) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(CStr(sourceNode.Tag))
                    UpdateSubfolderTags(sourceNode)
                    ' Nodes.Add returns the index of the added node, used to select it below.
                    Dim newTargetIndex As Integer = cn.Nodes.Add(sourceNode)

                    If (Not cn.IsExpanded) Then cn.Expand()

                    Treeview1.SelectedNode = cn.Nodes(newTargetIndex)

                    'files were dropped
                ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    Dim fileList() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())

                    Dim dropfile As String
                    For Each dropfile In fileList
                        Dim newUrl As String = CStr(cn.Tag) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(dropfile)
                        ' A name already present in the target is reported and skipped, and the
                        ' other files are still moved.
                        If System.IO.File.Exists(newUrl) Then
                            MsgBox(System.IO.Path.GetFileName(newUrl) & " Already exists. Choose a different name", MsgBoxStyle.Information, FolderAlreadyExistsTitle)
                        Else
                            System.IO.File.Move(dropfile, newUrl)
                        End If

                    Next dropfile

                    'listview1 node was moved
                ElseIf e.Data.GetDataPresent(GetType(ListViewItem)) Then
                    Dim oneLvItem As ListViewItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                    ' The dragged item is moved and removed first; a removed item is no longer in
                    ' SelectedItems, so the loop below moves only the other items still selected.
                    System.IO.File.Move(CStr(oneLvItem.Tag), CStr(cn.Tag) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(CStr(oneLvItem.Tag)))
                    oneLvItem.Remove()

                    ' move any other selected items
                    If ListView1.SelectedItems.Count > 0 Then
                        Dim item As ListViewItem
                        For Each item In ListView1.SelectedItems
                            System.IO.File.Move(CStr(item.Tag), CStr(cn.Tag) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(CStr(item.Tag)))
                            item.Remove()
                        Next item
                    End If
                End If

            End If


        Catch ex As Exception
            ' Any failure is shown as a message, moves done before it stay done, and the highlight
            ' cleanup and selection reset below run either way.
            MsgBox(ex.Message)
        End Try

        ' remove any highlighting
        Me.ClearNodeColors(Treeview1.Nodes(0))
        ' highlight original object
        Treeview1.SelectedNode = _draggedNode

    End Sub

    ''' <summary>
    ''' Resets colors on the node and its children, recursing only into expanded nodes, so
    ''' highlighting inside a collapsed branch is left as it is; Color.Empty means the tree's
    ''' default colors.
    ''' </summary>
    Private Sub ClearNodeColors(ByVal node As TreeNode)

        ' if node is highlighted
        If Not node.BackColor.Equals(Color.Empty) Then
            ' remove color
            node.BackColor = Color.Empty
            node.ForeColor = Color.Empty
        End If
        If Not node.FirstNode Is Nothing Then
            If node.IsExpanded Then
                Dim CurrentNode As TreeNode
                For Each CurrentNode In node.Nodes
                    If Not CurrentNode.BackColor.Equals(Color.Empty) Then
                        CurrentNode.BackColor = Color.Empty
                        CurrentNode.ForeColor = Color.Empty
                    End If
                    If Not CurrentNode.FirstNode Is Nothing Then
                        If CurrentNode.IsExpanded Then
                            ClearNodeColors(CurrentNode)
                        End If
                    End If
                Next CurrentNode
            End If
        End If
    End Sub

#End Region

End Class
