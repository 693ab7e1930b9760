Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' These fields sit in the designer-generated region, so the forms designer rewrites them, and
    ''' hand edits here can be lost. Each is declared WithEvents so handler methods can attach to it
    ''' with a Handles clause. Dropping WithEvents, or renaming a field outside the designer, breaks
    ''' every Handles clause that names it.
    ''' </summary>
    Friend WithEvents FavoriteOpen As TD.SandBar.MenuButtonItem
    Friend WithEvents FavoriteCut As TD.SandBar.MenuButtonItem
    Friend WithEvents FavoriteCopy As TD.SandBar.MenuButtonItem
    Friend WithEvents FavoriteDelete As TD.SandBar.MenuButtonItem
    Friend WithEvents FavoriteRename As TD.SandBar.MenuButtonItem
    Friend WithEvents ButtonItem10 As TD.SandBar.ButtonItem
    Friend WithEvents ilInternetExplorer As System.Windows.Forms.ImageList
    Friend WithEvents ButtonItem1 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem17 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem2 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem3 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem4 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem5 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem6 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem18 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem19 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem20 As TD.SandBar.ButtonItem
    Friend WithEvents ilStandard As System.Windows.Forms.ImageList
    Friend WithEvents ilFormatting As System.Windows.Forms.ImageList
    Friend WithEvents tbrStandard As TD.SandBar.ToolBar
    Friend WithEvents ButtonItem32 As TD.SandBar.ButtonItem
    Friend WithEvents mnuEditCut As TD.SandBar.MenuButtonItem
    Friend WithEvents ButtonItem33 As TD.SandBar.ButtonItem
    Friend WithEvents mnuEditCopy As TD.SandBar.MenuButtonItem
    Friend WithEvents ButtonItem34 As TD.SandBar.ButtonItem
    Friend WithEvents mnuEditPaste As TD.SandBar.MenuButtonItem
    Friend WithEvents ButtonItem35 As TD.SandBar.ButtonItem
    Friend WithEvents mnuEditUndo As TD.SandBar.MenuButtonItem
    Friend WithEvents ButtonItem36 As TD.SandBar.ButtonItem
    Friend WithEvents mnuEditRedo As TD.SandBar.MenuButtonItem
    Friend WithEvents ButtonItem48 As TD.SandBar.ButtonItem
    Friend WithEvents ButtonItem49 As TD.SandBar.ButtonItem
    ''' <summary>
    ''' InitializeComponent registers this as the form's MainMenuStrip, holding the File, View and
    ''' Help menus, with Folders Pane and Reading Pane Right checked from the start.
    ''' </summary>
    Friend WithEvents MenuBar2 As TD.SandBar.MenuBar
    Friend WithEvents mnuFile As TD.SandBar.MenuBarItem
    Friend WithEvents mnuFileExit As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem6 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuBarItem7 As TD.SandBar.MenuBarItem
    Friend WithEvents mnuEdit As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem1 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem2 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem3 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem4 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem5 As TD.SandBar.MenuButtonItem
    Friend WithEvents mnuEditDelete As TD.SandBar.MenuButtonItem
    Friend WithEvents mnuEditSelectAll As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem4 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuBarItem5 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem6 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem1 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem7 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem2 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuBarItem3 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuBarItem8 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem8 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem9 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem10 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem11 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem12 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem13 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuButtonItem14 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem9 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuBarItem10 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem15 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem11 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem16 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem12 As TD.SandBar.MenuBarItem
    Friend WithEvents MenuButtonItem17 As TD.SandBar.MenuButtonItem
    Friend WithEvents MenuBarItem13 As TD.SandBar.MenuBarItem
    ''' <summary>
    ''' AxWebBrowser is the interop wrapper around the SHDocVw ActiveX control, so this field hosts
    ''' a COM component rather than a native Windows Forms control, and its events come through that
    ''' wrapper.
    ''' </summary>
    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents FoldersPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' This uses ImageList1, which holds two blank 16 by 16 bitmaps, so image indexes 0 and 1 are
    ''' valid but draw nothing. Label editing and drops are enabled, and its context menu carries
    ''' Open, New Folder, Rename and Delete.
    ''' </summary>
    Friend WithEvents Treeview1 As System.Windows.Forms.TreeView
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    ''' <summary>
    ''' This is added to the form's Controls between RightPanel and LeftPanel. Because controls
    ''' added later dock first, LeftPanel (200 wide) takes the left edge, this splitter follows it,
    ''' and RightPanel fills what remains.
    ''' </summary>
    Friend WithEvents LeftSplitter As System.Windows.Forms.Splitter
    ''' <summary>
    ''' This fills whatever RightPanel leaves after MiddlePanel and RightSplitter, and its only
    ''' child is AxWebBrowser1, which is itself docked to fill.
    ''' </summary>
    Friend WithEvents BrowserPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowserBorderPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Inside RightPanel this sits between MiddlePanel, docked left at 250 wide, and BrowserPanel,
    ''' which fills the rest, so dragging it trades width between the favorites list and the
    ''' browser.
    ''' </summary>
    Friend WithEvents RightSplitter As System.Windows.Forms.Splitter
    ''' <summary>
    ''' This holds ListView1 in list view, using ilIcons at 32-bit colour depth as its small images.
    ''' HideSelection is off, so the selected favorite stays highlighted when focus moves to the
    ''' browser.
    ''' </summary>
    Friend WithEvents MiddlePanel As System.Windows.Forms.Panel
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents MenuBarItem14 As TD.SandBar.MenuBarItem

    ''' <summary>
    ''' InitializeComponent creates this container first and hands it to both image lists and both
    ''' context menus, so disposing it in Dispose releases all of them together.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ' values the form reads: message box titles, the embedded default favorite icon, the name
    ' of the icon cache folder and the favorites' file extension
    Private Const DeleteConfirmationTitle As String = "Delete Folder"
    Private Const FolderAlreadyExistsTitle As String = "Name Already Exists"
    Private Const DefaultIconFileText As String = "DefaultIcon.png"
    ''' <summary>
    ''' This is evaluated per instance right after MyBase.New returns and before InitializeComponent
    ''' runs, so it already holds the assembly's product name while the controls are built.
    ''' </summary>
    Private ReadOnly ApplicationName As String = My.Application.Info.ProductName
    ''' <summary>
    ''' Being Shared, this decode runs once when the class is first used, and every instance and
    ''' other Friend code read the same value.
    ''' </summary>
    Friend Shared ReadOnly FavoriteExtension As String = StringDecoder.Decode("t/(6")

    Public Sub New()
        ' The base Form constructor must run first. VB then runs field initializers such as
        ' ApplicationName, and only after that does InitializeComponent build and lay out the
        ' controls.
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Overloads Overrides replaces the base Dispose(Boolean). The disposing argument is True for
    ''' an explicit Dispose and False from finalization, when managed objects like the container
    ''' must not be touched.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing if InitializeComponent never ran, so this check avoids a null
        ' reference on a half-built form.
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        ' This runs after the container is released, whatever the value of disposing, so the base
        ' form still frees its own handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.FileExitMenu = New TD.SandBar.MenuButtonItem("E&xit")
        Me.mnuFile = New TD.SandBar.MenuBarItem("&File", Me.FileExitMenu)
        Me.FoldersPaneMenu = New TD.SandBar.MenuButtonItem("&Folders Pane")
        Me.ViewReadingPaneRightMenu = New TD.SandBar.MenuButtonItem("&Right")
        Me.ViewReadingPaneOffMenu = New TD.SandBar.MenuButtonItem("&Off")
        Me.ViewReadingPaneMenu = New TD.SandBar.MenuButtonItem("&Reading Pane", Me.ViewReadingPaneRightMenu, Me.ViewReadingPaneOffMenu)
        Me.MenuBarItem15 = New TD.SandBar.MenuBarItem("&View", Me.FoldersPaneMenu, Me.ViewReadingPaneMenu)
        Me.HelpAboutMenu = New TD.SandBar.MenuButtonItem("&About")
        Me.MenuBarItem16 = New TD.SandBar.MenuBarItem("&Help", Me.HelpAboutMenu)
        Me.MenuBar2 = New TD.SandBar.MenuBar
        Me.IEBack = New TD.SandBar.ButtonItem("Back")
        Me.IEForward = New TD.SandBar.ButtonItem("Forward")
        Me.IEStop = New TD.SandBar.ButtonItem("Stop")
        Me.IERefresh = New TD.SandBar.ButtonItem("Refresh")
        Me.IEHome = New TD.SandBar.ButtonItem("Home")
        Me.IESearch = New TD.SandBar.ButtonItem("Search")
        Me.IEAddFavorite = New TD.SandBar.ButtonItem("Add Favorite")
        Me.NewFolderToolbarMenu = New TD.SandBar.MenuButtonItem("Folder")
        Me.NewToolbarMenu = New TD.SandBar.DropDownMenuItem("New", Me.NewFolderToolbarMenu)
        Me.ToolBar3 = New TD.SandBar.ToolBar
        Me.IEURL = New TD.SandBar.ComboBoxItem
        Me.GoButton = New TD.SandBar.ButtonItem("Go")
        Me.ToolBar4 = New TD.SandBar.ToolBar
        Me.stbMain = New System.Windows.Forms.StatusBar
        Me.StatusBrowser = New System.Windows.Forms.StatusBarPanel
        Me.LeftPanel = New System.Windows.Forms.Panel
        Me.FolderPaneSubHeader = New VisualFavorites.PaneCaption
        Me.Treeview1 = New System.Windows.Forms.TreeView
        Me.FolderMenuOpen = New TD.SandBar.MenuButtonItem("&Open")
        Me.FolderMenuNewFolder = New TD.SandBar.MenuButtonItem("&New Folder")
        Me.FolderMenuRename = New TD.SandBar.MenuButtonItem("Re&name")
        Me.FolderMenuDelete = New TD.SandBar.MenuButtonItem("&Delete")
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LeftSplitter = New System.Windows.Forms.Splitter
        Me.RightPanel = New System.Windows.Forms.Panel
        Me.MiddlePanel = New System.Windows.Forms.Panel
        Me.FavoritesPaneSubHeader = New VisualFavorites.PaneCaption
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.FavoriteOpen = New TD.SandBar.MenuButtonItem("&Open")
        Me.FavoriteRename = New TD.SandBar.MenuButtonItem("Re&name")
        Me.FavoriteDelete = New TD.SandBar.MenuButtonItem("&Delete")
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.RightSplitter = New System.Windows.Forms.Splitter
        Me.BrowserPanel = New System.Windows.Forms.Panel
        Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser
        Me.LeftPanel.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        Me.MiddlePanel.SuspendLayout()
        Me.BrowserPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuBar2
        '
        Me.FoldersPaneMenu.Checked = True
        Me.ViewReadingPaneRightMenu.Checked = True
        Me.MenuBar2.Items.AddRange(New ToolStripItem() {Me.mnuFile, Me.MenuBarItem15, Me.MenuBarItem16})
        '
        'ToolBar3, ToolBar4
        '
        Me.ToolBar3.Items.AddRange(New ToolStripItem() {Me.IEBack, Me.IEForward, Me.IEStop, Me.IERefresh, Me.IEHome, Me.IESearch, Me.IEAddFavorite, Me.NewToolbarMenu})
        Me.ToolBar4.Items.AddRange(New ToolStripItem() {Me.IEURL, Me.GoButton})
        Me.ToolBar4.Dock = DockStyle.Top
        Me.ToolBar4.Stretch = True
        Me.IEURL.ControlWidth = 300
        '
        'stbMain
        '
        Me.stbMain.ShowPanels = True
        Me.stbMain.Panels.Add(Me.StatusBrowser)
        Me.StatusBrowser.AutoSize = StatusBarPanelAutoSize.Spring
        '
        'ImageList1, ilIcons: blank placeholders stand in for the tree's folder art
        '
        Me.ImageList1.Images.Add(New Bitmap(16, 16))
        Me.ImageList1.Images.Add(New Bitmap(16, 16))
        Me.ilIcons.ColorDepth = ColorDepth.Depth32Bit
        '
        'LeftPanel
        '
        Me.Treeview1.Dock = DockStyle.Fill
        Me.Treeview1.ImageList = Me.ImageList1
        Me.Treeview1.LabelEdit = True
        Me.Treeview1.AllowDrop = True
        Me.Treeview1.ContextMenuStrip = New ContextMenuStrip(Me.components)
        Me.Treeview1.ContextMenuStrip.Items.AddRange(New ToolStripItem() {Me.FolderMenuOpen, Me.FolderMenuNewFolder, Me.FolderMenuRename, Me.FolderMenuDelete})
        Me.LeftPanel.Controls.Add(Me.Treeview1)
        Me.LeftPanel.Controls.Add(Me.FolderPaneSubHeader)
        Me.LeftPanel.Dock = DockStyle.Left
        Me.LeftPanel.Width = 200
        '
        'MiddlePanel
        '
        Me.ListView1.Dock = DockStyle.Fill
        Me.ListView1.View = View.List
        Me.ListView1.SmallImageList = Me.ilIcons
        Me.ListView1.LabelEdit = True
        Me.ListView1.HideSelection = False
        Me.ListView1.ContextMenuStrip = New ContextMenuStrip(Me.components)
        Me.ListView1.ContextMenuStrip.Items.AddRange(New ToolStripItem() {Me.FavoriteOpen, Me.FavoriteRename, Me.FavoriteDelete})
        Me.MiddlePanel.Controls.Add(Me.ListView1)
        Me.MiddlePanel.Controls.Add(Me.FavoritesPaneSubHeader)
        Me.MiddlePanel.Dock = DockStyle.Left
        Me.MiddlePanel.Width = 250
        '
        'BrowserPanel
        '
        Me.AxWebBrowser1.Dock = DockStyle.Fill
        Me.BrowserPanel.Controls.Add(Me.AxWebBrowser1)
        Me.BrowserPanel.Dock = DockStyle.Fill
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.BrowserPanel)
        Me.RightPanel.Controls.Add(Me.RightSplitter)
        Me.RightPanel.Controls.Add(Me.MiddlePanel)
        Me.RightPanel.Dock = DockStyle.Fill
        '
        'MainForm
        '
        Me.ClientSize = New Size(900, 600)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuBar2
        Me.Controls.Add(Me.RightPanel)
        Me.Controls.Add(Me.LeftSplitter)
        Me.Controls.Add(Me.LeftPanel)
        Me.Controls.Add(Me.ToolBar4)
        Me.Controls.Add(Me.ToolBar3)
        Me.Controls.Add(Me.MenuBar2)
        Me.Controls.Add(Me.stbMain)
        Me.LeftPanel.ResumeLayout(False)
        Me.MiddlePanel.ResumeLayout(False)
        Me.BrowserPanel.ResumeLayout(False)
        Me.RightPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

#End Region

End Class
