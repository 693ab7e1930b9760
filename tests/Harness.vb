<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts MainForm on a Favorites tree in a temporary home folder, and does to it what a user does:
''' presses keys, answers message boxes, drops data on a folder.
''' </summary>
Public MustInherit Class Harness
    Implements IDisposable

    ' test.runsettings points HOME at a folder of the tests' own
    Friend ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Friend ReadOnly Favorites As String = Path.Combine(Home, StringDecoder.Decode(ChrW(&H1C) & ";,5(3.?)"))
    ' the favorites' file extension, section and icon key, as the program names them
    Friend Shared ReadOnly Extension As String = MainForm.FavoriteExtension
    Friend Shared ReadOnly Section As String = StringDecoder.Decode(ChrW(&H13) & "4.?(4?." & ChrW(9) & "25(.9/.")
    Friend Shared ReadOnly IconKey As String = StringDecoder.Decode(ChrW(&H13) & "954" & ChrW(&H1C) & "36?")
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

    ''' <summary>Writes an Internet Shortcut file into the folder.</summary>
    Friend Shared Function WriteFavorite(ByVal folder As String, ByVal name As String, ByVal url As String, Optional ByVal iconFile As String = Nothing) As String
        Dim file As String = Path.Combine(folder, name & Extension)
        System.IO.File.WriteAllText(file, "[" & Section & "]" & vbCrLf & "URL=" & url & vbCrLf & If(iconFile Is Nothing, "", IconKey & "=" & iconFile & vbCrLf))
        Return file
    End Function

    ''' <summary>Writes a page with this title to a temporary file and returns its file URL.</summary>
    Friend Function WritePage(ByVal name As String, ByVal title As String) As String
        Dim file As String = Path.Combine(Home, name & ".html")
        System.IO.File.WriteAllText(file, "<html><head><title>" & title & "</title></head><body>" & name & "</body></html>")
        Return New Uri(file).AbsoluteUri
    End Function

    Friend Shared Sub Press(ByVal control As Control, ByVal key As Keys)
        Raise(control, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    Friend Shared Sub Raise(ByVal control As Control, ByVal method As String, ByVal args As EventArgs)
        control.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, New Type() {args.GetType()}, Nothing).Invoke(control, New Object() {args})
        Application.DoEvents()
    End Sub

    ''' <summary>Drags the data over the folder's node and drops it there.</summary>
    Friend Sub Drop(ByVal node As TreeNode, ByVal data As DataObject)
        Dim at As Point = Form.Treeview1.PointToScreen(New Point(node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height \ 2))
        Dim args As New DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.None)
        Raise(Form.Treeview1, "OnDragEnter", args)
        Raise(Form.Treeview1, "OnDragOver", args)
        Raise(Form.Treeview1, "OnDragDrop", args)
    End Sub

    ''' <summary>Types a name into the label edit box open on the control and presses Enter.</summary>
    Friend Shared Sub TypeLabel(ByVal control As Control, ByVal text As String)
        Dim box As TextBox = FindEditBox(control)
        box.Text = text
        Press(box, Keys.Enter)
    End Sub

    Private Shared Function FindEditBox(ByVal control As Control) As TextBox
        ' Mono keeps the list's edit box among the controls that Controls leaves out
        Dim all As Control() = DirectCast(control.Controls.GetType().GetMethod("GetAllControls", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control.Controls, Nothing), Control())
        For Each child As Control In all
            If TypeOf child Is TextBox AndAlso child.Visible Then Return DirectCast(child, TextBox)
            Dim box As TextBox = FindEditBox(child)
            If box IsNot Nothing Then Return box
        Next
        Return Nothing
    End Function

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
