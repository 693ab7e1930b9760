' Stand-in for TD.SandBar, a commercial menu and toolbar library that no registry serves: a small
' working replacement on the Windows Forms ToolStrip classes, with only the members the program calls.
Namespace TD.SandBar

    Public Class MenuBar
        Inherits MenuStrip
    End Class

    Public Class ToolBar
        Inherits ToolStrip

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    Public Class ToolBarContainer
        Inherits ToolStripPanel
    End Class

    Public Class MenuBarItem
        Inherits ToolStripMenuItem

        Public Sub New(ByVal text As String, ByVal ParamArray items As ToolStripItem())
            MyBase.New(text, Nothing, items)
        End Sub
    End Class

    ''' <summary>A menu item that raises Activate when the user clicks it.</summary>
    Public Class MenuButtonItem
        Inherits ToolStripMenuItem

        Public Event Activate As EventHandler

        Public Sub New(ByVal text As String, ByVal ParamArray items As ToolStripItem())
            MyBase.New(text, Nothing, items)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent Activate(Me, e)
        End Sub
    End Class

    ''' <summary>A toolbar button that raises Activate when the user clicks it.</summary>
    Public Class ButtonItem
        Inherits ToolStripButton

        Public Event Activate As EventHandler

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent Activate(Me, e)
        End Sub
    End Class

    ''' <summary>A toolbar button with a drop-down list; clicking the button part raises Activate.</summary>
    Public Class DropDownMenuItem
        Inherits ToolStripSplitButton

        Public Event Activate As EventHandler

        Public Sub New(ByVal text As String, ByVal ParamArray items As ToolStripItem())
            MyBase.New(text, Nothing, items)
        End Sub

        Protected Overrides Sub OnButtonClick(ByVal e As EventArgs)
            MyBase.OnButtonClick(e)
            RaiseEvent Activate(Me, e)
        End Sub
    End Class

    ''' <summary>A toolbar combo box; ComboBox is the box the user types into.</summary>
    Public Class ComboBoxItem
        Inherits ToolStripComboBox

        Public WriteOnly Property ControlWidth() As Integer
            Set(ByVal value As Integer)
                AutoSize = False
                Width = value
            End Set
        End Property
    End Class

End Namespace
