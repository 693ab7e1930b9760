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
    Friend WithEvents Treeview1 As System.Windows.Forms.TreeView
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents LeftSplitter As System.Windows.Forms.Splitter
    Friend WithEvents BrowserPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowserBorderPanel As System.Windows.Forms.Panel
    Friend WithEvents RightSplitter As System.Windows.Forms.Splitter
    Friend WithEvents MiddlePanel As System.Windows.Forms.Panel
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents MenuBarItem14 As TD.SandBar.MenuBarItem

#End Region

End Class
