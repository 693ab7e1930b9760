<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts MainForm on a Favorites tree in a temporary home folder, and does to it what a user does:
''' presses keys, answers message boxes, drops data on a folder.
''' </summary>
Public MustInherit Class Harness
    Implements IDisposable

    ' test.runsettings points HOME at a folder of the tests' own
    Friend ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Friend ReadOnly Favorites As String = Path.Combine(Home, "Favorites")
    Friend Form As MainForm

    Protected Sub New()
        If Path.GetFileName(Home) <> "app-tests-home" Then Throw New InvalidOperationException("Run the tests with test.runsettings.")
        If Directory.Exists(Home) Then Directory.Delete(Home, True)
        Directory.CreateDirectory(Path.Combine(Favorites, "News", "Local"))
        Directory.CreateDirectory(Path.Combine(Favorites, "Tech"))
    End Sub

    Friend Sub Start()
        Form = New MainForm()
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Dispose()
    End Sub

    ''' <summary>Selects the folder node with this path under the Favorites root.</summary>
    Friend Function SelectFolder(ByVal ParamArray names As String()) As TreeNode
        Dim node As TreeNode = Form.Treeview1.Nodes(0)
        For Each name As String In names
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
        Next
        Form.Treeview1.SelectedNode = node
        Application.DoEvents()
        Return node
    End Function

    Friend Shared Sub Press(ByVal control As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, New Object() {New KeyEventArgs(key)})
        Application.DoEvents()
    End Sub

    ''' <summary>Runs action and closes the first modal dialog it opens with the answer; returns the dialog's text.</summary>
    Friend Shared Function Answer(ByVal result As DialogResult, ByVal action As Action) As String
        Dim seen As String = Nothing
        Dim timer As New Timer()
        timer.Interval = 50
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If open.Modal Then
                                           seen = open.Text
                                           timer.Stop()
                                           open.DialogResult = result
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return seen
    End Function
End Class
