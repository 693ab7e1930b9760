''' <summary>
''' An action that runs only while the command is enabled; its bindings follow SetEnabled.
''' </summary>
Friend Class ToggleCommand
    Public Delegate Sub CommandAction()
    Public Event EnabledChanged(ByVal enabled As Boolean)

    Private ReadOnly _action As CommandAction
    Private _enabled As Boolean = True

    Public Sub New(ByVal action As CommandAction)
        _action = action
    End Sub

    Public Function IsEnabled() As Boolean
        Return _enabled
    End Function

    Public Sub SetEnabled(ByVal value As Boolean)
        If _enabled <> value Then
            _enabled = value
            RaiseEvent EnabledChanged(value)
        End If
    End Sub

    Public Sub Execute()
        If _enabled Then _action()
    End Sub
End Class

''' <summary>Runs a command when its key goes down on a control.</summary>
Friend NotInheritable Class KeyBinding
    Private Sub New()
    End Sub

    Public Shared Sub Bind(ByVal key As Keys, ByVal control As Control, ByVal command As ToggleCommand)
        AddHandler control.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                        If e.KeyData = key AndAlso command.IsEnabled() Then
                                            command.Execute()
                                            e.Handled = True
                                        End If
                                    End Sub
    End Sub
End Class

''' <summary>Keeps a menu or toolbar item enabled with the command that it runs.</summary>
Friend MustInherit Class ItemBinding
    Protected Shared Sub Follow(ByVal item As ToolStripItem, ByVal command As ToggleCommand)
        item.Enabled = command.IsEnabled()
        AddHandler command.EnabledChanged, Sub(enabled As Boolean) item.Enabled = enabled
    End Sub
End Class

''' <summary>Runs a command when a menu item is activated.</summary>
Friend NotInheritable Class MenuButtonItemBinding
    Inherits ItemBinding

    Public Shared Sub Bind(ByVal item As TD.SandBar.MenuButtonItem, ByVal command As ToggleCommand)
        AddHandler item.Activate, AddressOf command.Execute
        Follow(item, command)
    End Sub
End Class

''' <summary>Runs a command when a toolbar button is activated.</summary>
Friend NotInheritable Class ButtonItemBinding
    Inherits ItemBinding

    Public Shared Sub Bind(ByVal item As TD.SandBar.ButtonItem, ByVal command As ToggleCommand)
        AddHandler item.Activate, AddressOf command.Execute
        Follow(item, command)
    End Sub
End Class

''' <summary>Runs a command when a drop-down button is activated.</summary>
Friend NotInheritable Class DropDownMenuItemBinding
    Inherits ItemBinding

    Public Shared Sub Bind(ByVal item As TD.SandBar.DropDownMenuItem, ByVal command As ToggleCommand)
        AddHandler item.Activate, AddressOf command.Execute
        Follow(item, command)
    End Sub
End Class
