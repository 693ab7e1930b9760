''' <summary>
''' Help > About: the program's name and version, and a button that closes the box.
''' </summary>
Friend Class AboutForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The box shows name and version only; the version comes from Version.ToString(), which gives
    ''' all four parts, major.minor.build.revision.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim info As Label = New Label()
        info.Dock = DockStyle.Fill
        info.TextAlign = ContentAlignment.MiddleCenter
        info.Text = My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString()
        Dim OKButton As Button = New Button()
        OKButton.Text = "OK"
        OKButton.Dock = DockStyle.Bottom
        ' Setting DialogResult makes a click close the modal box and return OK to ShowDialog, and
        ' AcceptButton makes Enter do the same.
        OKButton.DialogResult = DialogResult.OK
        Controls.Add(info)
        Controls.Add(OKButton)
        AcceptButton = OKButton
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ' CenterParent places the box over the form that passes itself to ShowDialog.
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 120)
        Text = "About " & My.Application.Info.ProductName
    End Sub
End Class
