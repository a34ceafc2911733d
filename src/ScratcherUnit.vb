Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Configuration
Imports System.Threading

Public MustInherit Class ScratcherUnit
    Inherits BackgroundWorker
    Implements IScratchUnit

#Region "vars"

    ''' <summary>
    ''' AppSettings value resolved in the constructor, with any "SPIDER||" or "SUBSPIDER||" prefix
    ''' and any ";name" suffix removed; it is navigated once the hold timer releases the seed.
    ''' </summary>
    Protected _pageURL As String
    ''' <summary>
    ''' Seed this unit serves; its cancelling event is bound to SeedCancelled, and status, percent
    ''' and the final collection are reported back through it.
    ''' </summary>
    Private WithEvents _seed As seed
    Private _doc As HtmlDocument
    Protected HTMLproxyObject As WebProxy
    Protected SecondaryProxyObject As WebProxy
    ''' <summary>
    ''' True only when the configured page value started with "SPIDER||".
    ''' </summary>
    Protected _isSpider As Boolean = False
    ''' <summary>
    ''' Incremented once for each item that WorkSub processes.
    ''' </summary>
    Protected threadCnt As Integer = 0
    Protected _threadlogger As ThreadLogger
    Protected _blacklister As BlackLister
    Protected _thisislastSeed As Boolean = False
    Protected baseURL As String
    ''' <summary>
    ''' Text after the first ";" in the page value, or in baseURL if that also contains ";", in
    ''' which case the baseURL one wins.
    ''' </summary>
    Protected _smartName As String = String.Empty
    ''' <summary>
    ''' Polled once a second by TimeCheck until the previous seed lets this one start; created in
    ''' StartWorker.
    ''' </summary>
    Protected WithEvents holdtimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Counts ticks spent waiting on a previous seed that is past Initialized; the wait ends after
    ''' 12 of them.
    ''' </summary>
    Private timercount As Integer = 0
    ''' <summary>
    ''' Seed started before this one; TimeCheck holds navigation back based on its status and
    ''' percent.
    ''' </summary>
    Private _lastSeed As seed = Nothing
    ''' <summary>
    ''' Hidden browser that loads the page; a non-null value also marks that navigation has begun,
    ''' which SeedCancelled relies on.
    ''' </summary>
    Private WithEvents _wb As WebBrowser

    Private _url As String
#End Region

#Region "props"

    ''' <summary>
    ''' Created on first read through the subclass's CreateAndStartLogger(66). Ended sets it to
    ''' Nothing, so any later read builds a new logger, and the IsNot Nothing checks elsewhere are
    ''' therefore always true.
    ''' </summary>
    Public Property logger() As ThreadLogger
        Get
            If _threadlogger Is Nothing Then
                CreateAndStartLogger(66)
            End If
            Return _threadlogger
        End Get

        Set(ByVal value As ThreadLogger)
            _threadlogger = value
        End Set
    End Property

    ''' <summary>
    ''' Subclasses return the element collections to scan. The base returns Nothing, which makes
    ''' Work log "URL site did not load" and post an empty result.
    ''' </summary>
    Default Public Overridable ReadOnly Property DocumentTagsToScan(ByVal doc As HtmlDocument, ByVal URL As String,
                                                            ByVal initPage As Boolean) As HtmlElementCollection() _
        Implements IScratchUnit.DocumentTagsToScan
        Get
            Return Nothing
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Throws if the unit was built without a seed.
    ''' </summary>
    Public ReadOnly Property seedArgs As Object() Implements IScratchUnit.seedArgs
        Get
            Return _seed.Args
        End Get
    End Property

    Public ReadOnly Property scratchunit As ScratcherUnit Implements IScratchUnit.scratchunit
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Document As HtmlDocument
        Get
            Return _doc
        End Get
    End Property

    Public Property ThisIsLastSeed As Boolean Implements IScratchUnit.ThisIsLastSeed
        Get
            Return _thisislastSeed
        End Get
        Set(ByVal value As Boolean)
            _thisislastSeed = value
        End Set
    End Property

    ''' <summary>
    ''' Turns one extracted item into a result object. A non-empty BlackListReturnString comes back
    ''' to be logged in the blacklist, and errorcnt may be raised.
    ''' </summary>
    Public MustOverride Function AbstractHTMLObject(ByVal arg As String, ByVal site As String,
                                                    ByRef BlackListReturnString As String, ByRef errorcnt As Integer) _
        As Object

    Public MustOverride Sub CreateAndStartLogger(ByVal cnt As Integer)

    ''' <summary>
    ''' Called by Work when every scanned element was skipped or failed, so the skipped count is at
    ''' least the element total.
    ''' </summary>
    Public MustOverride Sub handleNoElements(ByVal URL As String, ByRef obj As List(Of Object), ByVal errorcnt As Integer)

    ''' <summary>
    ''' Filters an item against the blacklist before extracting it. In checkonly mode it only
    ''' records the key and returns the item itself as a non-null marker, so the caller knows it
    ''' passed.
    ''' </summary>
    Public Overridable Function AbstractHTMLObjectByBlackList(ByVal arg As String, ByVal site As String,
                                                              ByVal bl As BlackLister, ByRef errorcnt As Integer,
                                                              Optional checkonly As Boolean = False) As Object
        If bl IsNot Nothing AndAlso bl.Itemexists(String.Format("{1}_{0}", arg, site)) Then
            logger.Log(ThreadLogger.logstatus.OutofTargetRange, site, "")
            Return Nothing
        End If
        If checkonly Then
            bl.Log(String.Format("{0}_{1}", site, arg))
            Return arg
        End If
        Dim BlackListReturnString = String.Empty
        Dim s = AbstractHTMLObject(arg, site, BlackListReturnString, errorcnt)
        If BlackListReturnString <> String.Empty Then
            bl.Log(BlackListReturnString)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Bound to the seed's cancelling event. It only acts once the browser exists, meaning
    ''' TimeCheck has already started navigation.
    ''' </summary>
    Public Sub SeedCancelled()
        ' Unhooking DocumentCompleted keeps a page that finishes loading later from starting the
        ' worker. Because the unit disposes itself, it cannot be restarted.
        If Not _wb Is Nothing Then
            RemoveHandler _wb.DocumentCompleted, AddressOf InitiateWorkerAfterDoc
            holdtimer.Stop()
            holdtimer.Dispose()
            If IsBusy() Then
                CancelAsync()
            End If
            _seed.Status = seed.seedStatus.failed
            _seed.percent = 100
            _seed.Report("", -1)
            _seed.PostCollection(Nothing)
            If logger IsNot Nothing Then
                logger.Log(ThreadLogger.logstatus.systemException, "SEED", "Cancelled by user")
            End If
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Subclasses return one of three things for an element: a String item, an Object() whose index
    ''' 3 holds the dedupe key, or a List(Of Object) of string items. The base only forces the
    ''' element visible and returns Nothing, which Work logs as "Unknown object returned".
    ''' </summary>
    Public Overridable Function GetItemFromTag(ByRef arg As Object, ByVal url As String, initPage As Boolean,
                                               doc As HtmlDocument) As Object _
        Implements IScratchUnit.GetItemFromTag
        Dim webbrowsertags = CType(arg, HtmlElement)
        CType(webbrowsertags.DomElement, mshtml.IHTMLElement).[style].[display] = "block"
        webbrowsertags = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Cancelling NewWindow stops the hidden browser from opening pop-up windows.
    ''' </summary>
    Private Sub WebBrowser1_NewWindow(ByVal sender As Object, ByVal e As CancelEventArgs)
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Sets up the hidden browser and starts navigation. The worker starts later from
    ''' DocumentCompleted, so this method returns before any parsing happens.
    ''' </summary>
    Private Sub DocumentRequestByProxy(ByVal URL As String)
        Try
            ' No response is read from this request; only its RequestUri is used, as the parsed
            ' address given to Navigate.
            Dim baseRequest As HttpWebRequest = HttpWebRequest.Create(URL)
            baseRequest.Proxy = Me.HTMLproxyObject
            _wb = New WebBrowser()

            _wb.ScriptErrorsSuppressed = True
            RemoveHandler _wb.DocumentCompleted, AddressOf InitiateWorkerAfterDoc
            AddHandler _wb.DocumentCompleted, AddressOf InitiateWorkerAfterDoc
            RemoveHandler _wb.NewWindow, AddressOf WebBrowser1_NewWindow
            AddHandler _wb.NewWindow, AddressOf WebBrowser1_NewWindow
            _wb.Tag = URL

            _wb.Visible = False
            _wb.AllowNavigation = False 'proxy does not pass through redirect. handle redirect seperately in the scratcher class
            ' The Tag becomes the URL argument in Work. A trailing slash is dropped, so "a/b/"
            ' becomes "a/b".
            If _wb.Tag.ToString.EndsWith("/") Then _wb.Tag = _wb.Tag.ToString.Substring(0, _wb.Tag.ToString.LastIndexOf("/"))
            ' A final script or page file name is cut back to its folder, so "a/b/list.php"
            ' becomes "a/b". A tag with neither suffix is left whole.
            If _
                _wb.Tag.ToString.EndsWith(".asp") OrElse _wb.Tag.ToString.EndsWith(".aspx") _
                OrElse _wb.Tag.ToString.EndsWith(".php") _
                OrElse _wb.Tag.ToString.EndsWith(".cgi") OrElse _wb.Tag.ToString.EndsWith(".html") OrElse _
                _wb.Tag.ToString.EndsWith(".htm") Then _
                _wb.Tag = _wb.Tag.ToString.Substring(0, _wb.Tag.ToString.LastIndexOf("/"))
            _wb.Navigate(baseRequest.RequestUri)
        Catch webEX As WebException
            logger.Log(ThreadLogger.logstatus.systemException, URL, "URL Failed to load in Web Browser")
            _seed.Status = seed.seedStatus.failed
            _seed.percent = 100
            _seed.Report("", -1)
            _seed.PostCollection(Nothing)
        Catch ex As Exception
            logger.Log(ThreadLogger.logstatus.systemException, URL, ex.ToString)
            _seed.Status = seed.seedStatus.failed
            _seed.percent = 100
            _seed.Report("", -1)
            _seed.PostCollection(Nothing)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The url parameter is an AppSettings key, not an address. Its value is a format string whose
    ''' {0} is filled from the seed's first argument.
    ''' </summary>
    Public Sub New(ByVal thisSeed As seed, ByVal url As String, ByVal bl As BlackLister,
                   Optional ByVal htmlProxy As WebProxy = Nothing, Optional ByVal secondaryproxy As WebProxy = Nothing,
                   Optional ByVal thisbaseURL As String = "")
        _blacklister = bl
        baseURL = thisbaseURL
        Me.WorkerSupportsCancellation = True
        If Not htmlProxy Is Nothing Then
            Me.HTMLproxyObject = htmlProxy
        End If

        If Not secondaryproxy Is Nothing Then

            SecondaryProxyObject = secondaryproxy
        End If


        Me.WorkerReportsProgress = True
        _seed = thisSeed
        If Not _seed Is Nothing Then
            RemoveHandler _seed.cancelling, AddressOf SeedCancelled
            AddHandler _seed.cancelling, AddressOf SeedCancelled
            _pageURL = String.Format(ConfigurationManager.AppSettings(url), _seed.Args(0))
            If _seed.lastseed Then
                ThisIsLastSeed = True
            End If
        Else
            _pageURL = String.Format(ConfigurationManager.AppSettings(url))
        End If
        If _pageURL.StartsWith("SPIDER||") Then
            _isSpider = True
            _pageURL = _pageURL.Replace("SPIDER||", "")
        Else
            _pageURL = _pageURL.Replace("SUBSPIDER||", "")
        End If
        ' Only the first two ";" parts are kept; anything after a second ";" is dropped.
        If _pageURL.Contains(";") Then
            _smartName = _pageURL.Split(";")(1)
            _pageURL = _pageURL.Split(";")(0)
        End If
        ' With no base URL given, the cleaned page URL serves as the site name passed to Work.
        If baseURL = "" Then baseURL = _pageURL
        If baseURL.Contains(";") Then
            _smartName = baseURL.Split(";")(1)
            baseURL = baseURL.Split(";")(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns False only for a null or empty item, which the caller counts as skipped. Otherwise
    ''' it returns True even if extraction threw, because WorkEnd has already counted the failure.
    ''' </summary>
    Public Function WorkSub(ByVal item As String, ByRef obj As List(Of Object), ByRef errorcnt As Integer, ByVal site As String,
                            ByRef bl As BlackLister) As Boolean
        If item IsNot Nothing AndAlso item <> String.Empty Then
            Try
                ' Any exception from extraction is passed on as an argument array holding the
                ' exception rather than raised.
                threadCnt += 1

                Dim args(1) As Object
                args(0) = AbstractHTMLObjectByBlackList(item, site, bl, errorcnt)
                args(1) = item
                WorkEnd(args, obj, errorcnt)

            Catch ex As Exception
                Dim args(1) As Object
                args(0) = ex
                args(1) = item
                WorkEnd(args, obj, errorcnt)

            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' e(0) is a result, an exception or Nothing, and e(1) is the item used in log lines. Each call
    ''' either adds one object to obj or raises errorcnt by one, which keeps Work's progress
    ''' arithmetic balanced.
    ''' </summary>
    Public Sub WorkEnd(ByVal e() As Object, ByRef obj As List(Of Object), ByRef errorcnt As Integer)
        Try

            ' A non-exception result is added as it is; an Object() from GetItemFromTag is stored
            ' whole.
            If Not e Is Nothing AndAlso Not e(0) Is Nothing AndAlso Not TypeOf e(0) Is Exception Then
                Try
                    If Not e(0) Is Nothing Then
                        obj.Add(e(0))
                        If Not logger Is Nothing Then logger.Log(ThreadLogger.logstatus.succeeded, CStr(e(1)), "")
                    Else
                        errorcnt += 1

                    End If

                    Exit Sub
                Catch ex As Exception
                    errorcnt += 1
                    logger.Log(ThreadLogger.logstatus.systemException, CStr(e(1)), ex.ToString)
                    Exit Sub
                End Try
            End If
            If Not e Is Nothing AndAlso Not e(0) Is Nothing AndAlso TypeOf e(0) Is Exception Then
                errorcnt += 1
                logger.Log(ThreadLogger.logstatus.systemException, CStr(e(1)), e(0).ToString)
                Exit Sub
            End If
            ' Reached when e(0) is Nothing, such as a blacklisted item or a subclass returning
            ' Nothing, and counted as an error.
            errorcnt += 1
            logger.Log(ThreadLogger.logstatus.notTarget, CStr(e(1)), "unknown")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' DoWork handler. Its argument array comes from InitiateWorkerAfterDoc: 0 document, 1 URL from
    ''' the browser Tag, 2 browser, 3 previous seed, 4 base URL used as site, 5 blacklister.
    ''' </summary>
    Protected Sub Work(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles Me.DoWork

        Try
            Dim l As Integer = 0
            Dim addedcount As Integer = 0
            Dim URL As String = String.Empty
            Dim site As String = String.Empty
            Dim cnt As Integer = 0
            Dim isCOm As Boolean = False
            Dim doc As HtmlDocument = e.Argument(0)
            Dim bl As BlackLister = e.Argument(5)
            ' Result layout is {collected objects, browser, previous seed}. Ended reads index 0;
            ' the list is filled in place through ByRef calls.
            e.Result = New Object() {New List(Of Object), e.Argument(2), e.Argument(3)}
            Dim urls As New List(Of HtmlElementCollection)
            Dim els As HtmlElementCollection()
            URL = e.Argument(1)
            site = e.Argument(4)

            ' Addresses ending in .com or .net set the flag passed as initPage to both
            ' DocumentTagsToScan and GetItemFromTag.
            If URL.ToLower.EndsWith(".com") OrElse URL.ToLower.EndsWith(".net") Then
                isCOm = True
            End If
            els = DocumentTagsToScan(e.Argument(0), URL, isCOm)
            If Not els Is Nothing Then
                ' Distinct removes repeated references to the same collection; elements shared
                ' between two different collections are still counted twice.
                urls.AddRange(els.Distinct)
            End If
            For Each elcol As HtmlElementCollection In urls

                cnt += elcol.Count

            Next
            ' A negative progress value carries the total element count; report copies it into the
            ' seed's percent field unchanged.
            ReportProgress(cnt * -1)
            If CancellationPending Then
                e.Cancel = True
            End If
            Dim oldper As Integer = 0

            Dim dupelist As New List(Of String)
            ' If nothing was found to scan, the Else branch logs a load failure and returns an
            ' empty list instead of failing the seed.
            If urls.Count > 0 And cnt > 0 Then
                For Each elcol As HtmlElementCollection In urls

                    For Each elm As HtmlElement In elcol

                        If CancellationPending Then
                            e.Cancel = True
                            ReportProgress(100)
                            Exit Sub
                        End If
                        ' Progress is reported only when the processed count changed. For example,
                        ' 10 of 40 elements handled reports 25.
                        If addedcount <> oldper Then
                            ReportProgress(CInt(addedcount / cnt * 100))
                            oldper = addedcount
                        End If
                        Try
                            Dim obj1 = GetItemFromTag(elm, site, isCOm, doc)
                            ' Each string is tried once; an empty string or one containing
                            ' "banner" counts as skipped. A string that WorkSub accepts is added
                            ' to dupelist even if extraction failed.
                            If TypeOf obj1 Is String Then
                                If Not dupelist.Contains(CStr(obj1)) AndAlso Not obj1.ToString.Contains("banner") _
                                    AndAlso Not obj1.ToString = String.Empty Then

                                    If WorkSub(CStr(obj1), e.Result(0), l, site, bl) = False Then
                                        l += 1
                                        logger.Log(ThreadLogger.logstatus.notTarget, elm.OuterHtml, "")
                                    Else
                                        dupelist.Add(obj1)
                                    End If
                                Else
                                    l += 1
                                    logger.Log(ThreadLogger.logstatus.notTarget, elm.OuterHtml, "No Need")
                                End If

                            ElseIf TypeOf obj1 Is Object() Then
                                ' The key at index 3 is checked against the blacklist only, and
                                ' the array itself becomes the result. Its key is added to
                                ' dupelist whether or not it passed.
                                If Not dupelist.Contains(CStr(obj1(3))) AndAlso obj1(3).ToString.Contains("banner") = False Then
                                    Dim obj2 = AbstractHTMLObjectByBlackList(obj1(3).ToString, site, bl, l, True)
                                    If obj2 IsNot Nothing Then

                                        ' Index 1 is the site here, so log lines for these items
                                        ' name the site, not the item.
                                        WorkEnd({obj1, site}, e.Result(0), l)
                                    Else
                                        l += 1
                                        logger.Log(ThreadLogger.logstatus.notTarget, elm.OuterHtml, "No Need")
                                    End If
                                    dupelist.Add(CStr(obj1(3)))
                                Else
                                    l += 1
                                    logger.Log(ThreadLogger.logstatus.notTarget, elm.OuterHtml, "No Need")
                                End If

                            ElseIf TypeOf obj1 Is List(Of Object) Then
                                Dim setl = False, addedcnt As Integer = 0
                                ' Any element that is not a String makes the cast fail; the outer
                                ' Catch then counts the whole element as skipped.
                                For Each li As String In CType(obj1, List(Of Object))
                                    If Not dupelist.Contains(li) Then
                                        If WorkSub(li, e.Result(0), l, site, bl) Then
                                            addedcnt += 1
                                            dupelist.Add(li)
                                        End If
                                    Else
                                        setl = True
                                    End If
                                Next
                                ' An element whose list added nothing new counts as one skip. A
                                ' list that adds several items raises the total by several.
                                If addedcnt = 0 Then l += 1
                                If setl Then
                                    logger.Log(ThreadLogger.logstatus.notTarget, elm.OuterHtml, "No Need")
                                End If
                            Else
                                l += 1
                                logger.Log(ThreadLogger.logstatus.notTarget, elm.OuterHtml, "Unknown object returned")
                            End If
                            addedcount = e.Result(0).Count + l
                        Catch ex As Exception
                            l += 1
                            addedcount = e.Result(0).Count + l
                            logger.Log(ThreadLogger.logstatus.systemException, site, ex.ToString)
                        End Try
                    Next
                Next

                If l >= cnt Then
                    handleNoElements(site, e.Result(0), l)
                Else
                    Dim cnt2 As Integer = 0
                    ' The loop ends when the total reaches cnt, when cancellation was set, or
                    ' after 600 sleeps of 50 ms (about 30 seconds) counted only while the total is
                    ' within 2 of cnt.
                    Do While addedcount < cnt AndAlso cnt2 < 600
                        If e.Cancel Then
                            Exit Do
                        End If
                        If addedcount >= cnt - 2 Then
                            cnt2 += 1
                        End If
                        If addedcount <> oldper Then
                            ReportProgress(CInt(addedcount / cnt * 100))
                            oldper = addedcount
                        End If
                        Thread.Sleep(50)
                    Loop

                End If


            Else
                ' These local values are not read again before the method returns.
                addedcount = 1
                l += 1
                cnt = 1
                ReportProgress(100)
                logger.Log(ThreadLogger.logstatus.systemException, URL, "URL site did not load")
            End If

        Catch ex As Exception
            ReportProgress(100)
            logger.Log(ThreadLogger.logstatus.systemException, baseURL, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after Work. It posts the distinct results to the seed, publishes the logger's summary
    ''' and logs, then releases the browser and this unit.
    ''' </summary>
    Protected Sub Ended(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles Me.RunWorkerCompleted
        Try
            If Not e.Cancelled Then
                If Not e.Result(0) Is Nothing Then
                    _seed.Status = seed.seedStatus.Completed
                    _seed.percent = 100
                    Dim kl As New List(Of Object)
                    ' Distinct uses default equality: duplicate strings collapse, but separate
                    ' Object() results stay apart even when their contents match.
                    kl.AddRange(CType(e.Result(0), List(Of Object)).Distinct)
                    _seed.PostCollection(kl)
                Else
                    _seed.Status = seed.seedStatus.failed
                    _seed.percent = 100
                End If
            Else
                _seed.Status = seed.seedStatus.failed
                _seed.percent = 100
            End If
            ' Summary and log publishing happen only for uncancelled runs; a cancelled run only
            ' marks the seed failed.
            If Not e.Cancelled Then
                If Not logger Is Nothing Then
                    Dim lcnt As Integer = logger.Summarize()
                    _seed.percent = 100
                    _seed.Report(logger.Summary, lcnt)
                    logger.publishExceptionLog()
                    logger.publishLogReport()
                End If
            Else
                _seed.percent = 100

                _seed.Status = seed.seedStatus.failed
            End If
            ' Setting logger to Nothing goes through the property setter; a later read would make
            ' a new logger.
            _doc = Nothing
            logger = Nothing
            _wb.Dispose()
            _wb = Nothing
            Me.Dispose()

        Catch ex As Exception
            _seed.percent = 100

            _seed.Status = seed.seedStatus.failed
            logger.Log(ThreadLogger.logstatus.systemException, baseURL, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' DocumentCompleted handler. The handlers are removed first so that frames or later loads do
    ''' not start the worker a second time, since RunWorkerAsync throws while busy.
    ''' </summary>
    Protected Sub InitiateWorkerAfterDoc(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Try
            RemoveHandler CType(sender, WebBrowser).DocumentCompleted, AddressOf InitiateWorkerAfterDoc
            RemoveHandler CType(sender, WebBrowser).NewWindow, AddressOf WebBrowser1_NewWindow
            Dim URL As String = "none"
            _seed.Status = seed.seedStatus.processing
            _seed.Report("", -1)
            _doc = CType(sender, WebBrowser).Document
            URL = CType(sender, WebBrowser).Tag

            ' Argument order must match the indices Work reads.
            RunWorkerAsync(New Object() {_doc, URL, sender, _lastSeed, baseURL, _blacklister})

        Catch ex As Exception
            logger.Log(ThreadLogger.logstatus.systemException, "Doc Initialization", ex.ToString)
            _seed.percent = 100
            _seed.Status = seed.seedStatus.failed
        End Try
    End Sub

    ''' <summary>
    ''' Each tick either restarts the timer to keep waiting or stops it and begins navigation. A
    ''' previous seed still Initialized holds this one indefinitely without using up the 12-tick
    ''' limit.
    ''' </summary>
    Private Sub TimeCheck() Handles holdtimer.Tick
        If Not _lastSeed Is Nothing Then

            ' Waiting continues while the previous seed is neither completed nor failed, at 15
            ' percent or less, and fewer than 12 counted ticks have passed.
            If (_lastSeed.Status <> seed.seedStatus.Completed AndAlso _lastSeed.Status <> seed.seedStatus.failed AndAlso
                _lastSeed.percent <= 15 AndAlso timercount < 12) _
                OrElse _lastSeed.Status = seed.seedStatus.Initialized Then
                holdtimer.Stop()
                ' Stop and Start restart the one-second interval.
                If _lastSeed.Status <> seed.seedStatus.Initialized Then timercount += 1
                holdtimer.Start()
                Exit Sub
            End If
        End If
        holdtimer.Stop()
        Try
            _seed.Status = seed.seedStatus.Started
            _seed.Report("", -1)
            ' Navigation starts only once, because the timer was stopped above.
            DocumentRequestByProxy(_pageURL)
        Catch ex As Exception
            _seed.Status = seed.seedStatus.failed
            _seed.percent = 100
            logger.Log(ThreadLogger.logstatus.systemException, "seeding", ex.ToString)
            _seed.Report("", -1)

        End Try
    End Sub

    ''' <summary>
    ''' Entry point. Nothing loads until the first tick one second later, and the previous seed
    ''' decides how long that takes.
    ''' </summary>
    Public Sub StartWorker(Optional ByVal lastseedstarted As seed = Nothing) Implements IScratchUnit.StartWorker
        _lastSeed = lastseedstarted
        holdtimer = New System.Windows.Forms.Timer()
        holdtimer.Interval = 1000
        holdtimer.Start()
    End Sub

    ''' <summary>
    ''' Mirrors each worker progress value, including the negative element total, into the seed as
    ''' processing.
    ''' </summary>
    Public Sub report(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles Me.ProgressChanged
        _seed.Status = seed.seedStatus.processing
        _seed.percent = e.ProgressPercentage
        _seed.Report("", -1)
    End Sub
End Class
