' Wires the main form's favorites tree, favorites list and embedded web browser together, and adds
' a small session holder and a string decoder. Drag handlers on the tree highlight the node under
' the pointer and scroll near the edges, while DragEnter and DragLeave save and restore the real
' selection around a drag. Browser events keep the window title, the address box, the status bar
' and the toolbar shortcuts in step with the page. UserSession keeps one shared instance, which
' stays Nothing until CreateInstance runs. StringDecoder turns the encoded literals used in this
' file into plain strings at run time.
Imports System.IO

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Middle panel width saved by HideReadingPane and put back by ShowReadingPane. It is 0 until
    ''' the pane has been hidden once.
    ''' </summary>
    Private _savedMiddleWidth As Integer

    Private Sub TreeDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Treeview1.DragOver
        If TypeOf sender Is TreeView Then
            Dim myTreeView As TreeView = DirectCast(sender, TreeView)

            Dim p As Point = myTreeView.PointToClient(New Point(e.X, e.Y))
            ' dy is the distance from the pointer to the bottom edge. With a height of 200 and the
            ' pointer at y=150, dy is 50: the lower half, so the next node is scrolled into view.
            Dim dy As Integer = myTreeView.Height - p.Y
            Dim node As TreeNode

            If dy < myTreeView.Height / 2 And dy > 0 Then
                node = myTreeView.GetNodeAt(p.X, p.Y)
                If node IsNot Nothing AndAlso node.NextVisibleNode IsNot Nothing Then
                    node.NextVisibleNode.EnsureVisible()
                End If
            End If

            If dy > myTreeView.Height / 2 And dy < myTreeView.Height Then
                node = myTreeView.GetNodeAt(p.X, p.Y)
                If node IsNot Nothing AndAlso node.PrevVisibleNode IsNot Nothing Then
                    node.PrevVisibleNode.EnsureVisible()
                End If
            End If
            'Select the node at the mouse position.
            Dim myNode As TreeNode = myTreeView.GetNodeAt(p)
            ' The colour check skips repainting while the pointer stays on a node that is already
            ' highlighted. ClearNodeColors starts at Nodes(0), so the tree needs at least one root
            ' node.
            If myNode IsNot Nothing AndAlso Not myNode.BackColor.Equals(System.Drawing.SystemColors.Highlight) Then
                ClearNodeColors(myTreeView.Nodes(0))
                myNode.BackColor = System.Drawing.SystemColors.Highlight
                myNode.ForeColor = System.Drawing.SystemColors.HighlightText
            End If
        End If
    End Sub

    Private Sub ResetTreeSelection(ByVal sender As Object, ByVal e As System.EventArgs) Handles Treeview1.DragLeave
        ClearNodeColors(Treeview1.Nodes(0))
        Treeview1.SelectedNode = _draggedNode
    End Sub

    Private Sub DragEnterEffect(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Treeview1.DragEnter
        ' Clears the real selection so that only the drop-target highlight shows during the drag.
        ' ResetTreeSelection restores it from _draggedNode.
        _draggedNode = Treeview1.SelectedNode
        Treeview1.SelectedNode = Nothing
        ' Tree nodes and list items are moved, and files dragged in from outside are copied. Any
        ' other data is refused.
        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent(GetType(ListViewItem)) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TreeItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Treeview1.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub ListMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub ActivateFavorite(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.ItemActivate, FavoriteOpen.Activate
        OpenFavorite()
    End Sub

    Private Sub RenameFile(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView1.AfterLabelEdit
        If e.Label IsNot Nothing Then
            Dim tag As String = CStr(ListView1.Items(e.Item).Tag)
            ' Keeps the folder part of the old path, then appends the new label and a decoded
            ' suffix.
            tag = tag.Substring(0, tag.Length - System.IO.Path.GetFileName(tag).Length) & e.Label & StringDecoder.Decode("t/(6")
            If File.Exists(tag) = False Then
                ' If the new path exists, the edit is refused and the label goes back to its old
                ' text.
                Directory.Move(CStr(ListView1.Items(e.Item).Tag), tag)
                ListView1.Items(e.Item).Tag = tag
            Else
                MsgBox("The file: " & System.IO.Path.GetFileName(CStr(ListView1.Items(e.Item).Tag)) & " already exists", MsgBoxStyle.Critical, "")
                e.CancelEdit = True
            End If
        End If
    End Sub

    Private Sub ListItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub ShowReadingPane(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewReadingPaneRightMenu.Activate
        ViewReadingPaneOffMenu.Checked = False
        ViewReadingPaneRightMenu.Checked = True
        BrowserPanel.Visible = True
        RightSplitter.Enabled = True
        ' Width saved by the last HideReadingPane, or 0 if the pane was never hidden.
        MiddlePanel.Width = _savedMiddleWidth
    End Sub

    Private Sub HideReadingPane(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewReadingPaneOffMenu.Activate
        ViewReadingPaneRightMenu.Checked = False
        ViewReadingPaneOffMenu.Checked = True
        BrowserPanel.Visible = False
        RightSplitter.Enabled = False
        ' Saves the width before widening, so ShowReadingPane can restore it. The middle panel
        ' then fills the right panel except for the splitter; for example, 800 - 4 = 796.
        _savedMiddleWidth = MiddlePanel.Width
        MiddlePanel.Width = RightPanel.Width - RightSplitter.Width
    End Sub

    Private Sub NavigateOnEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter goes to the text typed in the address box. Handled stops the key from being
        ' processed any further.
        If e.KeyCode = Keys.Enter Then
            AxWebBrowser1.Navigate(IEURL.ComboBox.Text)
            e.Handled = True
        End If
    End Sub

    Private Sub SuppressEnterKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
        End If
    End Sub

    Private Sub SuppressEnterKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' KeyPress counterpart of SuppressEnterKey: the carriage return character is swallowed
        ' here.
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
        End If
    End Sub

    Private Function ReloadBrowser() As Integer
        ' Refreshes, then stops, through both ExecWB and the control's own methods. It then
        ' navigates again to the current LocationURL, so the page reloads.
        AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_REFRESH, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
        AxWebBrowser1.Refresh()
        AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_STOP, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
        AxWebBrowser1.Stop()
        AxWebBrowser1.Navigate(AxWebBrowser1.LocationURL)
    End Function

    Private Sub OnBeforeNavigate(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles AxWebBrowser1.BeforeNavigate2
    End Sub

    Private Sub OnNavigateComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateComplete2Event) Handles AxWebBrowser1.NavigateComplete2
        IEURL.ComboBox.Text = AxWebBrowser1.LocationURL
    End Sub

    Private Sub OnDocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        ' The Stop shortcut is usable only while a page is loading; Search and Add Favorite only
        ' while it is idle.
        _stopShortcut.SetEnabled(AxWebBrowser1.Busy)
        _searchShortcut.SetEnabled(Not AxWebBrowser1.Busy)
        _addFavoriteShortcut.SetEnabled(Not AxWebBrowser1.Busy)
    End Sub

    Private Sub OnCommandStateChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_CommandStateChangeEvent) Handles AxWebBrowser1.CommandStateChange
        Select Case e.command
            ' 2 controls the Back shortcut and 1 the Forward shortcut. -1 makes the code read the
            ' state of the other shortcuts again from the browser.
            Case 2
                _backShortcut.SetEnabled(e.enable)
            Case 1
                _forwardShortcut.SetEnabled(e.enable)
            Case -1
                ' Refresh is enabled only when the status is exactly supported plus enabled. Any
                ' other mix of flags counts as disabled.
                Dim refreshEnabled As Boolean = AxWebBrowser1.QueryStatusWB(SHDocVw.OLECMDID.OLECMDID_REFRESH) = (SHDocVw.OLECMDF.OLECMDF_SUPPORTED Or SHDocVw.OLECMDF.OLECMDF_ENABLED)
                _refreshShortcut.SetEnabled(refreshEnabled)
                _stopShortcut.SetEnabled(AxWebBrowser1.Busy)
                _searchShortcut.SetEnabled(Not AxWebBrowser1.Busy)
                _addFavoriteShortcut.SetEnabled(Not AxWebBrowser1.Busy)
        End Select
    End Sub

    Private Sub OnTitleChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_TitleChangeEvent) Handles AxWebBrowser1.TitleChange
        ' Appending "" turns a Nothing title into an empty string.
        Me.Text = e.text & ""
    End Sub

    Private Sub OnStatusTextChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_StatusTextChangeEvent) Handles AxWebBrowser1.StatusTextChange
        StatusBrowser.Text = e.text
    End Sub

    Private Sub OnNewWindow(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow2Event) Handles AxWebBrowser1.NewWindow2
        ' Cancelling the event stops the browser from opening a separate window.
        e.cancel = True
    End Sub

    Private Sub ResizeAddressBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolBar4.Resize
        ' The address box takes the toolbar width minus a fixed 102 pixels; a 600-pixel toolbar
        ' gives 498.
        IEURL.ControlWidth = ToolBar4.Width - 102
    End Sub

End Class

''' <summary>
''' Holds an account name, a token and an enabled flag in one shared instance.
''' </summary>
<Serializable()> _
Friend Class UserSession
    Private _accountName As String
    Private _accountToken As String
    Private _enabled As Boolean
    Private Shared _instance As UserSession = Nothing

    Public Sub New()
    End Sub

    Public Shared Function CreateDefault() As UserSession
        Return Nothing
    End Function

    Public Sub Reset()
    End Sub

    Public Shared Sub DeleteAppConfigFile()
        Try
            ' The file path is the user data folder, a decoded separator and the value of an app
            ' setting whose key is decoded here. Any failure is swallowed, including a missing
            ' setting or file.
            File.Delete(Application.UserAppDataPath & StringDecoder.Decode(ChrW(6)) & System.Configuration.ConfigurationSettings.AppSettings(StringDecoder.Decode(ChrW(9) & "?..34=)" & ChrW(28) & "36?" & ChrW(20) & ";7?")))
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function HasCredentials() As Boolean
        ' In Visual Basic a Nothing string compares equal to String.Empty, so unset fields count
        ' as empty. The result is True only when an instance exists and both values are non-empty.
        If GetInstance() IsNot Nothing AndAlso GetInstance().GetAccountName() <> String.Empty AndAlso GetInstance().GetAccountToken() <> String.Empty Then
            Return True
        End If
        Return False
    End Function

    Public Shared Sub CreateInstance()
        _instance = New UserSession()
    End Sub

    Public Shared Function GetInstance() As UserSession
        If _instance Is Nothing Then
            ' CreateDefault returns Nothing, so this stays Nothing until CreateInstance has been
            ' called.
            _instance = CreateDefault()
        End If
        Return _instance
    End Function

    Public Function GetAccountName() As String
        Return _accountName
    End Function

    Public Sub SetAccountName(ByVal value As String)
        _accountName = value
    End Sub

    Public Function GetAccountToken() As String
        Return _accountToken
    End Function

    Public Sub SetAccountToken(ByVal value As String)
        _accountToken = value
    End Sub

    Public Function IsEnabled() As Boolean
        Return _enabled
    End Function

    Public Sub SetEnabled(ByVal value As Boolean)
        _enabled = value
    End Sub
End Class

Friend NotInheritable Class StringDecoder
    ''' <summary>
    ''' The private constructor stops instances from being created; only the shared Decode is used.
    ''' </summary>
    Private Sub New()
    End Sub

    Friend Shared Function Decode(ByVal value As String) As String
        Dim chars As Char() = value.ToCharArray()
        ' Walks from the last character down to index 0. An empty string skips the loop and comes
        ' back empty.
        Dim index As Integer = chars.Length
        Do
            Dim current As Integer = index
            index = current - 1
            If current <= 0 Then
                Exit Do
            End If
            ' Each character code is XORed with 90, so 65 becomes 27. XOR undoes itself, so the
            ' same call also encodes.
            chars(index) = ChrW(AscW(chars(index)) Xor 90)
        Loop
        ' Interning makes equal decoded strings share one instance.
        Return String.Intern(New String(chars))
    End Function
End Class
