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

''' <summary>Runs a command when a menu item is activated and keeps the item enabled with it.</summary>
Friend NotInheritable Class MenuButtonItemBinding
    Private Sub New()
    End Sub

    Public Shared Sub Bind(ByVal item As TD.SandBar.MenuButtonItem, ByVal command As ToggleCommand)
        AddHandler item.Activate, AddressOf command.Execute
        item.Enabled = command.IsEnabled()
        AddHandler command.EnabledChanged, Sub(enabled As Boolean) item.Enabled = enabled
    End Sub
End Class

''' <summary>Runs a command when a toolbar button is activated and keeps the button enabled with it.</summary>
Friend NotInheritable Class ButtonItemBinding
    Private Sub New()
    End Sub

    Public Shared Sub Bind(ByVal item As TD.SandBar.ButtonItem, ByVal command As ToggleCommand)
        AddHandler item.Activate, AddressOf command.Execute
        item.Enabled = command.IsEnabled()
        AddHandler command.EnabledChanged, Sub(enabled As Boolean) item.Enabled = enabled
    End Sub
End Class

''' <summary>Runs a command when a drop-down button is activated and keeps the button enabled with it.</summary>
Friend NotInheritable Class DropDownMenuItemBinding
    Private Sub New()
    End Sub

    Public Shared Sub Bind(ByVal item As TD.SandBar.DropDownMenuItem, ByVal command As ToggleCommand)
        AddHandler item.Activate, AddressOf command.Execute
        item.Enabled = command.IsEnabled()
        AddHandler command.EnabledChanged, Sub(enabled As Boolean) item.Enabled = enabled
    End Sub
End Class
