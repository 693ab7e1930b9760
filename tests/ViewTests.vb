''' <summary>
''' Drives the view menus, the F11 key and the About menu after the harness starts the form,
''' asserting pane visibility, menu check marks, middle-pane width, border style, window state and
''' the dialog title.
''' </summary>
Public Class ViewTests
    Inherits Harness

    <Fact()>
    Public Sub ViewMenuHidesAndShowsThePanes()
        Start()
        Form.FoldersPaneMenu.PerformClick()
        Assert.False(Form.LeftPanel.Visible)
        Assert.False(Form.FoldersPaneMenu.Checked)
        Form.FoldersPaneMenu.PerformClick()
        Assert.True(Form.LeftPanel.Visible)

        ' Recorded before the reading pane is hidden so the test can confirm the original width
        ' comes back.
        Dim width As Integer = Form.MiddlePanel.Width
        Form.ViewReadingPaneOffMenu.PerformClick()
        Assert.False(Form.BrowserPanel.Visible)
        Assert.True(Form.ViewReadingPaneOffMenu.Checked)
        Assert.False(Form.ViewReadingPaneRightMenu.Checked)
        ' With the reading pane off, the middle panel should fill the right panel minus the
        ' splitter width.
        Assert.Equal(Form.RightPanel.Width - Form.RightSplitter.Width, Form.MiddlePanel.Width)
        Form.ViewReadingPaneRightMenu.PerformClick()
        Assert.True(Form.BrowserPanel.Visible)
        Assert.True(Form.ViewReadingPaneRightMenu.Checked)
        Assert.Equal(width, Form.MiddlePanel.Width)
    End Sub

    <Fact()>
    Public Sub F11TogglesFullScreen()
        Start()
        Press(Form, Keys.F11)
        Assert.Equal(FormBorderStyle.None, Form.FormBorderStyle)
        Press(Form, Keys.F11)
        Assert.Equal(FormBorderStyle.Sizable, Form.FormBorderStyle)
        Assert.Equal(FormWindowState.Normal, Form.WindowState)
    End Sub

    <Fact()>
    Public Sub AboutShowsTheProgramsNameAndVersion()
        Start()
        Dim title As String = Answer(DialogResult.OK, Sub() Form.HelpAboutMenu.PerformClick())
        Assert.StartsWith("About ", title)
    End Sub
End Class
