' Declares, as fields of the main form, the menu items, toolbar buttons, toolbar containers, image
' lists, status bar panel and pane captions that make up its window. Each is a Friend WithEvents
' field, so any part of the partial class can handle its events with Handles clauses. The fields
' only hold references and stay Nothing until assigned, and Option Strict Off permits late binding
' and implicit narrowing conversions on them.
Option Strict Off
Option Explicit On

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

    ''' <summary>
    ''' Renaming a WithEvents field also breaks every Handles clause that names it, so rename the
    ''' field and its handlers together.
    ''' </summary>
    Friend WithEvents MenuBarItem15 As TD.SandBar.MenuBarItem
	Friend WithEvents MenuBarItem16 As TD.SandBar.MenuBarItem
	Friend WithEvents MenuBarItem17 As TD.SandBar.MenuBarItem
	Friend WithEvents FoldersPaneMenu As TD.SandBar.MenuButtonItem
	''' <summary>
	''' A StatusBarPanel is not a control by itself; its text shows only after it is added to a
	''' StatusBar's Panels collection.
	''' </summary>
	Friend WithEvents StatusBrowser As System.Windows.Forms.StatusBarPanel
	Friend WithEvents ViewReadingPaneMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents ViewReadingPaneRightMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents ViewReadingPaneBottomMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents ViewReadingPaneOffMenu As TD.SandBar.MenuButtonItem
	''' <summary>
	''' Controls refer to images in an ImageList by index or key, so reordering its images changes
	''' what each indexed reference shows.
	''' </summary>
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents NavigateImageList As System.Windows.Forms.ImageList
	Friend WithEvents bottomMainSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents leftMainSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents rightMainSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents topMainSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents HelpAboutMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents FileExitMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents NewToolbarMenu As TD.SandBar.DropDownMenuItem
	Friend WithEvents NewFolderToolbarMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents MenuButtonItem18 As TD.SandBar.MenuButtonItem
	Friend WithEvents EditUndoDeleteMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents EditCutMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents EditCopyMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents EditPasteMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents EditCopyToFolderMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents EditMoveToFolderMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents EditSelectAllMenu As TD.SandBar.MenuButtonItem
	Friend WithEvents GoButton As TD.SandBar.ButtonItem
	Friend WithEvents EditInvertSelectionMenu As TD.SandBar.MenuButtonItem
	''' <summary>
	''' IEURL is a ComboBoxItem rather than a ButtonItem, so it takes typed text as well as raising
	''' events.
	''' </summary>
	Friend WithEvents IEURL As TD.SandBar.ComboBoxItem
	Friend WithEvents IESearch As TD.SandBar.ButtonItem
	Friend WithEvents ilIcons As System.Windows.Forms.ImageList
	Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
	Friend WithEvents IEStop As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem7 As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem8 As TD.SandBar.ButtonItem
	Friend WithEvents IERefresh As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem9 As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem11 As TD.SandBar.ButtonItem
	Friend WithEvents IEHome As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem12 As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem13 As TD.SandBar.ButtonItem
	Friend WithEvents IEAddFavorite As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem14 As TD.SandBar.ButtonItem
	Friend WithEvents IEBack As TD.SandBar.ButtonItem
	Friend WithEvents IEForward As TD.SandBar.ButtonItem
	Friend WithEvents ToolBar4 As TD.SandBar.ToolBar
	Friend WithEvents ToolBar3 As TD.SandBar.ToolBar

	''' <summary>
	''' These four fields use PaneCaption from the program's own VisualFavorites namespace, not a
	''' SandBar or Windows Forms type.
	''' </summary>
	Friend WithEvents FolderPaneSubHeader As VisualFavorites.PaneCaption
	Friend WithEvents FoldersPane As VisualFavorites.PaneCaption
	Friend WithEvents FavoritesPane As VisualFavorites.PaneCaption
	Friend WithEvents FavoritesPaneSubHeader As VisualFavorites.PaneCaption
#End Region
End Class
