Namespace VisualFavorites

    ''' <summary>
    ''' The caption strip across the top of a pane.
    ''' </summary>
    Friend Class PaneCaption
        Inherits System.Windows.Forms.Label

        Public Sub New()
            Dock = DockStyle.Top
            Height = 22
            TextAlign = ContentAlignment.MiddleLeft
            BackColor = SystemColors.ControlDark
            ForeColor = SystemColors.ControlLightLight
            Font = New Font(Font, FontStyle.Bold)
        End Sub
    End Class

End Namespace
