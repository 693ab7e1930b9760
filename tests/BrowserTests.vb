''' <summary>
''' These tests drive MainForm's address bar and navigation toolbar through the Harness and check
''' the browser, the form caption and the status bar. Pages are local HTML files from WritePage, so
''' the stub browser loads each one synchronously and every assertion can follow the click that
''' caused it.
''' </summary>
Public Class BrowserTests
    Inherits Harness

    <Fact()>
    Public Sub AddressEnterOrGoShowsThePage()
        Dim first As String = WritePage("first", "First page")
        Dim second As String = WritePage("second", "Second page")
        Start()
        Form.IEURL.ComboBox.Text = first
        ' Enter in the address box must navigate to the typed address, just as the Go button does
        ' further down.
        Press(Form.IEURL.ComboBox, Keys.Enter)
        Assert.Equal(first, Form.AxWebBrowser1.LocationURL)
        Assert.Contains("first", Form.AxWebBrowser1.Text)
        ' The form caption follows the page's title element.
        Assert.Equal("First page", Form.Text)
        Assert.Equal("Done", Form.StatusBrowser.Text)

        Form.IEURL.ComboBox.Text = second
        Form.GoButton.PerformClick()
        Assert.Equal("Second page", Form.Text)
        Assert.Equal(second, Form.IEURL.ComboBox.Text)
    End Sub

    <Fact()>
    Public Sub ToolbarFollowsTheBrowserHistory()
        Dim first As String = WritePage("first", "First page")
        Dim second As String = WritePage("second", "Second page")
        Dim home As String = WritePage("home", "Home page")
        Start()
        ' Before any page has loaded, Back, Forward and Stop are disabled, while Refresh and
        ' Search are enabled.
        Assert.False(Form.IEBack.Enabled)
        Assert.False(Form.IEForward.Enabled)
        Assert.False(Form.IEStop.Enabled)
        Assert.True(Form.IERefresh.Enabled)
        Assert.True(Form.IESearch.Enabled)

        Form.AxWebBrowser1.Navigate(first)
        Form.AxWebBrowser1.Navigate(second)
        Assert.True(Form.IEBack.Enabled)
        Assert.False(Form.IEForward.Enabled)
        Form.IEBack.PerformClick()
        Assert.Equal("First page", Form.Text)
        Assert.True(Form.IEForward.Enabled)
        Form.IEForward.PerformClick()
        Assert.Equal("Second page", Form.Text)
        Assert.False(Form.IEForward.Enabled)

        ' The file is rewritten so that only a real reload shows the new title; F5 and the Refresh
        ' button are each checked this way.
        File.WriteAllText(New Uri(second).LocalPath, "<title>Changed page</title>")
        Press(Form, Keys.F5)
        Assert.Equal("Changed page", Form.Text)
        File.WriteAllText(New Uri(second).LocalPath, "<title>Refreshed page</title>")
        Form.IERefresh.PerformClick()
        Assert.Equal("Refreshed page", Form.Text)

        ' An exception from these clicks would fail the test; nothing else is asserted about them.
        Form.IEStop.PerformClick()
        Form.IESearch.PerformClick()
        ' The variable is cleared in Finally, so a failure cannot send later tests' GoHome to this
        ' page.
        Environment.SetEnvironmentVariable("BROWSER_HOME_PAGE", home)
        Try
            Form.IEHome.PerformClick()
        Finally
            Environment.SetEnvironmentVariable("BROWSER_HOME_PAGE", Nothing)
        End Try
        Assert.Equal(home, Form.AxWebBrowser1.LocationURL)
    End Sub
End Class
