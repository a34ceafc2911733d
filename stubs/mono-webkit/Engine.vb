' Stand-in for the browser engine that Mono's System.Windows.Forms.WebBrowser drives, which
' Debian does not ship. It renders nothing: Navigation.Go fetches the page over HTTP, parses it
' with HtmlAgilityPack and raises the load events on the UI thread, so that the WebBrowser raises
' DocumentCompleted. Mono.WebBrowser loads the class Mono.WebKit.WebBrowser from the assembly
' mono-webkit when MONO_BROWSER_ENGINE=webkit; Visual Basic cannot declare one of that
' interface's events (its delegate returns a value), so WrapperBuilder.vb writes that class
' after the build, over this one.
Imports System.Net
Imports System.Threading

Namespace Mono.WebKit
    Public Class Engine
        Implements INavigation

        Private _document As Node = Node.Page(New HtmlAgilityPack.HtmlDocument, "about:blank")

        Public Event LoadStarted As LoadStartedEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler

        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            Return True
        End Function

        Public ReadOnly Property Document As IDocument
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property Navigation As INavigation
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Fetches and parses the page on a worker thread, then finishes the load on the thread
        ''' that asked for it. A page that cannot be fetched finishes with an empty document, as a
        ''' browser shows an error page.
        ''' </summary>
        Public Sub Go(url As String) Implements INavigation.Go
            Dim caller As SynchronizationContext = SynchronizationContext.Current
            RaiseEvent LoadStarted(Me, New LoadStartedEventArgs(url, ""))
            ThreadPool.QueueUserWorkItem(
                Sub(state)
                    Dim page As New HtmlAgilityPack.HtmlDocument
                    Try
                        Using client As New WebClient With {.Proxy = Nothing}
                            page.LoadHtml(client.DownloadString(url))
                        End Using
                    Catch
                    End Try
                    Dim finish As SendOrPostCallback =
                        Sub(unused)
                            _document = Node.Page(page, url)
                            RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(url))
                            RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(url))
                        End Sub
                    If caller Is Nothing Then finish(Nothing) Else caller.Post(finish, Nothing)
                End Sub)
        End Sub

        Public ReadOnly Property CanMove As Boolean Implements INavigation.CanGoBack, INavigation.CanGoForward
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property HistoryCount As Integer Implements INavigation.HistoryCount
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Function Move() As Boolean Implements INavigation.Back, INavigation.Forward
            Throw New NotSupportedException()
        End Function

        Public Sub Unsupported() Implements INavigation.Home, INavigation.Reload, INavigation.Stop
            Throw New NotSupportedException()
        End Sub

        ''' <summary>
        ''' The WebBrowser control refreshes itself when it is hidden; without a renderer there is
        ''' nothing to redraw.
        ''' </summary>
        Public Sub Reload(options As ReloadOption) Implements INavigation.Reload
        End Sub

        Public Sub Go(offset As Integer) Implements INavigation.Go
            Throw New NotSupportedException()
        End Sub

        Public Sub Go(offset As Integer, relative As Boolean) Implements INavigation.Go
            Throw New NotSupportedException()
        End Sub

        Public Sub Go(url As String, flags As LoadFlags) Implements INavigation.Go
            Throw New NotSupportedException()
        End Sub
    End Class
End Namespace
