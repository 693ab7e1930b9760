' Stand-in for the Internet Explorer ActiveX browser control (AxSHDocVw / SHDocVw), which is COM
' and Windows only: a plain control that loads a page through the framework's WebClient, shows the
' document's text, keeps a back/forward history and raises the browser events the program handles.
' GoHome goes to the address in the environment variable BROWSER_HOME_PAGE, about:blank when unset.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Namespace SHDocVw

    ''' <summary>
    ''' Carries the command numbers that ExecWB and QueryStatusWB take.
    ''' </summary>
    Public Enum OLECMDID
        OLECMDID_REFRESH = 22
        OLECMDID_STOP = 23
        OLECMDID_UPDATECOMMANDS = 30
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_DONTPROMPTUSER = 2
    End Enum

    <Flags()> _
    Public Enum OLECMDF
        OLECMDF_SUPPORTED = 1
        OLECMDF_ENABLED = 2
    End Enum

End Namespace

Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_BeforeNavigate2Event
    End Class

    Public Class DWebBrowserEvents2_NavigateComplete2Event
    End Class

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
    End Class

    Public Class DWebBrowserEvents2_CommandStateChangeEvent
        Public command As Integer
        Public enable As Boolean

        Public Sub New(ByVal command As Integer, ByVal enable As Boolean)
            Me.command = command
            Me.enable = enable
        End Sub
    End Class

    Public Class DWebBrowserEvents2_TitleChangeEvent
        Public text As String

        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

    Public Class DWebBrowserEvents2_StatusTextChangeEvent
        Public text As String

        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

    Public Class DWebBrowserEvents2_NewWindow2Event
        Public cancel As Boolean
    End Class

    Public Class AxWebBrowser
        Inherits TextBox

        Private ReadOnly _history As New List(Of String)
        Private _current As Integer = -1

        Public Event BeforeNavigate2 As EventHandler(Of DWebBrowserEvents2_BeforeNavigate2Event)
        Public Event NavigateComplete2 As EventHandler(Of DWebBrowserEvents2_NavigateComplete2Event)
        Public Event DocumentComplete As EventHandler(Of DWebBrowserEvents2_DocumentCompleteEvent)
        Public Event CommandStateChange As EventHandler(Of DWebBrowserEvents2_CommandStateChangeEvent)
        Public Event TitleChange As EventHandler(Of DWebBrowserEvents2_TitleChangeEvent)
        Public Event StatusTextChange As EventHandler(Of DWebBrowserEvents2_StatusTextChangeEvent)
        Public Event NewWindow2 As EventHandler(Of DWebBrowserEvents2_NewWindow2Event)

        Public RegisterAsBrowser As Boolean
        Public RegisterAsDropTarget As Boolean
        Public Silent As Boolean
        ''' <summary>
        ''' Busy is fixed at False, whereas the IE control's Busy is True while a page is still
        ''' loading.
        ''' </summary>
        Public ReadOnly Busy As Boolean = False

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        Private _locationURL As String = ""
        Public ReadOnly Property LocationURL() As String
            Get
                Return _locationURL
            End Get
        End Property

        Private _locationName As String = ""
        Public ReadOnly Property LocationName() As String
            Get
                Return _locationName
            End Get
        End Property

        Public Sub EndInit()
        End Sub

        ''' <summary>
        ''' Navigate loads the page synchronously and raises every browser event before it returns,
        ''' unlike the IE control, which navigates asynchronously and raises them later.
        ''' </summary>
        Public Sub Navigate(ByVal url As String)
            _history.RemoveRange(_current + 1, _history.Count - _current - 1)
            _history.Add(url)
            _current = _history.Count - 1
            Load(url)
        End Sub

        Public Sub GoHome()
            Dim home As String = Environment.GetEnvironmentVariable("BROWSER_HOME_PAGE")
            If String.IsNullOrEmpty(home) Then home = "about:blank"
            Navigate(home)
        End Sub

        Public Sub GoBack()
            If _current <= 0 Then Throw New InvalidOperationException("There is no page to go back to.")
            _current -= 1
            Load(_history(_current))
        End Sub

        Public Sub GoForward()
            If _current >= _history.Count - 1 Then Throw New InvalidOperationException("There is no page to go forward to.")
            _current += 1
            Load(_history(_current))
        End Sub

        Public Sub [Stop]()
            ' pages load synchronously, so no load is ever left to stop
        End Sub

        Public Sub CtlRefresh()
            If _current < 0 Then Throw New InvalidOperationException("There is no page to refresh.")
            Load(_history(_current))
        End Sub

        ''' <summary>
        ''' Only OLECMDID_UPDATECOMMANDS does anything here; refresh, stop and every other command
        ''' are ignored, unlike the IE control, which carries them out.
        ''' </summary>
        Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT, Optional ByRef pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
            If cmdID = SHDocVw.OLECMDID.OLECMDID_UPDATECOMMANDS Then RaiseCommandStates()
        End Sub

        ''' <summary>
        ''' cmdID is ignored, so every command reports the same status, whereas the IE control
        ''' reports each command's own status.
        ''' </summary>
        Public Function QueryStatusWB(ByVal cmdID As SHDocVw.OLECMDID) As SHDocVw.OLECMDF
            If _current < 0 Then Return SHDocVw.OLECMDF.OLECMDF_SUPPORTED
            Return SHDocVw.OLECMDF.OLECMDF_SUPPORTED Or SHDocVw.OLECMDF.OLECMDF_ENABLED
        End Function

        Private Sub Load(ByVal url As String)
            RaiseEvent BeforeNavigate2(Me, New DWebBrowserEvents2_BeforeNavigate2Event())
            RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent("Opening " & url))
            Dim document As String = ""
            Try
                If url <> "about:blank" Then document = New System.Net.WebClient().DownloadString(url)
            Catch ex As Exception
                document = ex.Message
            End Try
            _locationURL = url
            Dim title As Match = Regex.Match(document, "<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            _locationName = If(title.Success, title.Groups(1).Value.Trim(), url)
            Text = document
            RaiseEvent NavigateComplete2(Me, New DWebBrowserEvents2_NavigateComplete2Event())
            RaiseEvent TitleChange(Me, New DWebBrowserEvents2_TitleChangeEvent(_locationName))
            RaiseCommandStates()
            RaiseEvent StatusTextChange(Me, New DWebBrowserEvents2_StatusTextChangeEvent("Done"))
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent())
        End Sub

        Private Sub RaiseCommandStates()
            RaiseEvent CommandStateChange(Me, New DWebBrowserEvents2_CommandStateChangeEvent(1, _current < _history.Count - 1))
            RaiseEvent CommandStateChange(Me, New DWebBrowserEvents2_CommandStateChangeEvent(2, _current > 0))
            RaiseEvent CommandStateChange(Me, New DWebBrowserEvents2_CommandStateChangeEvent(-1, True))
        End Sub

    End Class

End Namespace
