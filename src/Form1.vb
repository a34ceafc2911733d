' Runs a main window that hands its panels and the licence's criteria module to a criteria
' controller, then turns a run request into chained scratch units, one per seed button. Each seed
' is a button stacked in a panel that shows its progress and outcome through its text and colours,
' and offers cancellation when clicked. ThreadLogger counts per-item outcomes against an expected
' thread count, builds a summary code and text, and writes its messages to a text file and its
' failures to an XML file. BlackListItem and ExceptionListItem are serializable records; the
' exception records are what the logger's XML file holds.
Imports System.Threading

''' <summary>
''' The main window: the criteria controller with the licence object's criteria module, the seed
''' panel, the result panel and the preview of the picture under the mouse.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Reads the licence from the running scraper application, uses its title as the window
    ''' caption, and gives the controller the form's panels together with the licence's criteria
    ''' module.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim license As ILicenseObject = ScraperApplicationModule.currentScraperApplication.MyLicense
        Me.Text = license.Title
        With CriteriaController1
            .SeedPanel = SeedPanel
            .ObjPanel = ObjPanel
            .ImgBox = ImgBox
            .LabelBox = LabelBox
            .AddCriteriaControlPanel(license.currentCriteriaModule)
        End With
    End Sub

    ''' <summary>
    ''' Shows whatever value the controller's threadalerts event passes, formatted into the label
    ''' text.
    ''' </summary>
    Private Sub SeedsLeft(ByVal val As Object) Handles CriteriaController1.threadalerts
        lblSeedsLeft.Text = String.Format("Seeds left: {0}", val)
    End Sub

    ''' <summary>
    ''' Starts a scratch unit for every seed, each waiting for the seed before it.
    ''' </summary>
    Private Sub RunSeeds() Handles CriteriaController1.RunButtonClicked
        ' Starts as Nothing, so the first seed gets no predecessor and each later seed is passed
        ' the one just before it.
        Dim lastseed As seed = Nothing
        ' ToList copies the seeds first, so the loop runs over the seeds that existed when it
        ' started, in panel order.
        For Each thisSeed As seed In SeedPanel.Controls.OfType(Of seed).ToList
            CriteriaController1.criteriaPanel.CreateScratchUnit(thisSeed, Nothing, Nothing, Nothing, lastseed)
            lastseed = thisSeed
        Next
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        ' Splits on spaces and drops empty entries, so "red  car" gives {"red", "car"} and a blank
        ' box gives no terms and starts no search.
        Dim terms() As String = txtSearch.Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If terms.Length > 0 Then ScraperApplicationModule.currentScraperApplication.MyLicense.currentSearchUnit(terms).StartWorker()
    End Sub
End Class

''' <summary>
''' A button that stands for one unit of work: its text and colours show status and percent,
''' clicking it while it is started can raise cancelling, and PostCollection forwards collected
''' objects through YouGotStuff.
''' </summary>
Public Class seed
    Inherits Button

    Public Delegate Sub YouGotStuffEventHandler(ByVal thisseed As seed, ByVal objects As List(Of Object))
    Public Delegate Sub cancellingEventHandler()
    Event YouGotStuff As YouGotStuffEventHandler
    Event cancelling As cancellingEventHandler

    Enum seedStatus
        Initialized
        Started
        processing
        Completed
        failed
    End Enum

    Public Sub dispose()
        MyBase.Dispose(True)
    End Sub
    Private _title As String
    Public ReadOnly Property SeedDesc() As String
        Get
            ' A negative percent carries a thread count instead: with title "Job" and percent -4,
            ' the title becomes "Job (4 threads) " and percent resets to 0, so the suffix is added
            ' only once.
            If _perc < 0 Then _title = String.Format("{0} ({1} threads) ", _title, _perc * -1) : _perc = 0
            ' Status picks the text; for example, processing at 40 percent gives "Job: Currently
            ' 40% completed", and only processing shows the percent figure.
            Return String.Format("{0}: {1}", _title, IIf(_status = seedStatus.Started, "Started", IIf(_status = seedStatus.Initialized, "Initialized", IIf(_status = seedStatus.failed, "Failed", IIf(_status = seedStatus.Completed, "100% Completed", String.Format("Currently {0}% completed", _perc))))))
        End Get
    End Property

    Private _perc As Integer = 0

    '' Originally we set this as a readonly variable with relation to the private Perc variable. 
    '' As we are now aggregating seed functionality, this variable is now custom to itself
    Public lastseed As Boolean = False

    ''' <summary>
    '' Variable that references the owner of the Seed
    ''' </summary>
    ''' <remarks>We use this variables an a Singleton to reference the main functions is work flow is neccessary</remarks>
    Private myform As Form1

    Private _status As seedStatus = seedStatus.Initialized
    Public Property Status() As seedStatus
        Get
            Return _status
        End Get
        Set(ByVal value As seedStatus)
            ' Once a seed has failed it stays failed, because later status assignments are
            ' ignored.
            If _status <> seedStatus.failed Then _status = value
        End Set
    End Property

    Public Property percent() As Integer
        Get
            Return _perc
        End Get
        Set(ByVal value As Integer)
            _perc = value
        End Set
    End Property


    ''' <summary>
    ''' Since the seed is set up to also track other orphaned processes of working threads,
    ''' A seed can be launched to by the main form and request feedback of more than one 
    ''' Thread. 
    ''' The Args will be transactional in the process of the threads. 
    ''' If the thread is sent to the other making-threads, it will only contain str[0]=originator,
    ''' Str[1]= method. 
    ''' The remaining codes will vary in response to the method and originator 
    ''' </summary>
    ''' <remarks></remarks>
    Public Args() As String
    ''' <summary>
    ''' Raises YouGotStuff with this seed as the sender, so one handler can tell seeds apart.
    ''' </summary>
    Public Sub PostCollection(ByVal objects As List(Of Object))
        RaiseEvent YouGotStuff(Me, objects)
    End Sub

    ''' <summary>
    ''' Redraws the button from its current state. Extended text follows a " - " only when it is
    ''' non-empty, and overrideCode only affects a completed seed.
    ''' </summary>
    Public Sub Report(Optional ByVal extended As String = "", Optional ByVal overrideCode As Integer = -1)

        Me.Text = String.Format("{0}{1}{2}", SeedDesc, IIf(extended.Length > 0, " - ", ""), extended)

        If Status = seedStatus.processing Then Me.BackColor = Color.LightSkyBlue

        If Status = seedStatus.Started Then
            ' Removing before adding keeps exactly one click handler attached however many times
            ' Report runs while the seed is started.
            RemoveHandler Me.Click, AddressOf seed_Click
            AddHandler Me.Click, AddressOf seed_Click
            ' Focus follows the newly started button only while CheckBox1 on the seed's own
            ' window is checked. A seed with no base control has no window.
            If myform IsNot Nothing AndAlso myform.CheckBox1.Checked Then Me.Focus()
            Me.BackColor = Color.Gray
        End If


        ' A completed seed is light green unless overrideCode is 0 (red), 1 (yellow-green), 2
        ' (light green) or 3 (green); these are the values ThreadLogger.Summarize returns.
        If Status = seedStatus.Completed Then
            Me.BackColor = Color.LightGreen
            If overrideCode > -1 Then
                Select Case overrideCode
                    Case 0
                        Me.BackColor = Color.Red
                        Me.ForeColor = Color.White
                    Case 1
                        Me.BackColor = Color.YellowGreen
                        Me.ForeColor = Color.Black
                    Case 3
                        Me.BackColor = Color.Green
                        Me.ForeColor = Color.White
                    Case 2
                        Me.BackColor = Color.LightGreen
                        Me.ForeColor = Color.Black
                End Select
            End If
        ElseIf Status = seedStatus.failed Then
            Me.BackColor = Color.DarkRed
            Me.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Without a base control the seed is not placed or drawn, and its window reference stays
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal seedargs() As String, ByVal baseControl As Control, Optional ByVal last As Boolean = False)

        Me._title = title
        Me._status = seedStatus.Initialized
        Me._perc = 0
        Me.Args = seedargs
        Me.lastseed = last
        If baseControl IsNot Nothing Then
            ' The base control must be a Panel, or CType throws InvalidCastException.
            With CType(baseControl, Panel)
                Me.Height = 45
                ' Sizes the button relative to the panel: for a 500-pixel panel it is 480 wide and
                ' sits 5 pixels from the left.
                Me.Width = baseControl.Size.Width * 0.96
                Me.Left = baseControl.Size.Width * 0.01
                Me.TextAlign = ContentAlignment.TopLeft
                Me.BackColor = Color.LightGray
                ' Stacks the button under the panel's last control, 46 pixels below that control's
                ' top, or at 1 when the panel is empty.
                If (baseControl.Controls.Count > 0) Then
                    Me.Top = baseControl.Controls(baseControl.Controls.Count - 1).Top + (Me.Height + 1)
                Else
                    Me.Top = 1
                End If
                ' The panel's parent is taken as the owning Form1, which is where the focus check
                ' box in Report is read from.
                myform = baseControl.Parent
                .Controls.Add(Me)

            End With
            Me.Report()
        End If
    End Sub


    Private Sub seed_Click(ByVal sender As Object, ByVal e As EventArgs)
        If MessageBox.Show("Cancel Seed?", "Cancelling seed", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
            ' Detaching the handler stops further prompts until Report runs again in the started
            ' state.
            RemoveHandler Me.Click, AddressOf seed_Click
            RaiseEvent cancelling()
        End If
    End Sub

End Class


''' <summary>
''' Tallies item outcomes for a known number of threads, keeps one message per item and an exception
''' record per failure, and can write both to the file names given at construction.
''' </summary>
Public Class ThreadLogger

    ''' <summary>
    ''' The later names are aliases, so succeeded counts as success, systemException as failed,
    ''' notTarget as Reject and OutofTargetRange as duplicate.
    ''' </summary>
    Public Enum logstatus
        duplicate
        success
        failed
        Reject
        succeeded = success
        systemException = failed
        notTarget = Reject
        OutofTargetRange = duplicate
    End Enum

    Private _messages As System.Collections.Generic.List(Of String)
    Private _exception As List(Of ExceptionListItem)
    Private _summary As String
    Private _filename As String
    Private _exceptionfilename As String

    ''' <summary>
    ''' Counts threads that were never logged: 10 expected with 5 successes, 2 failures and 1 reject
    ''' leaves 2 lost.
    ''' </summary>
    Public ReadOnly Property LostThreadCount() As Integer
        Get
            Return (_totalThreadCount - (_successCount + _failCount + _duplicateCount + _rejectCount))
        End Get
    End Property

    Public ReadOnly Property message() As System.Collections.Generic.List(Of String)
        Get
            If _messages Is Nothing Then _messages = New System.Collections.Generic.List(Of String)
            Return _messages
        End Get
    End Property

    Public ReadOnly Property Exceptions() As List(Of ExceptionListItem)
        Get
            If _exception Is Nothing Then _exception = New List(Of ExceptionListItem)
            Return _exception
        End Get
    End Property

    ''' <summary>
    ''' Writes only if the exception list exists; reading Exceptions creates it, so an empty list
    ''' can still be written.
    ''' </summary>
    Public Sub publishExceptionLog()
        If Me._exception IsNot Nothing Then
            Dim exceptionSerializer As New System.Xml.Serialization.XmlSerializer(GetType(System.Collections.Generic.List(Of ExceptionListItem)))
            Using textWriter As System.IO.TextWriter = New System.IO.StreamWriter(_exceptionfilename)
                exceptionSerializer.Serialize(textWriter, Me._exception)
            End Using
            exceptionSerializer = Nothing
        End If
    End Sub

    Public Sub publishLogReport()
        ' As with exceptions, the message file is written once the message list has been created,
        ' even if it holds nothing.
        If Me._messages IsNot Nothing Then
            Using msg As System.IO.TextWriter = New System.IO.StreamWriter(_filename)
                For Each item As String In Me.message
                    msg.WriteLine(item)
                Next
            End Using
        End If
    End Sub

    Public Sub New(ByVal filename As String, ByVal exceptionFilename As String, ByVal threadCount As Integer)
        _filename = filename
        _exceptionfilename = exceptionFilename
        _totalThreadCount = threadCount
    End Sub

    Public ReadOnly Property Summary() As String
        Get
            Return (_summary)
        End Get
    End Property

    ''' <summary>
    ''' Each non-zero tally appends a phrase to the summary text and may change the returned code.
    ''' With no counts the code is 0; success alone gives 3, and any duplicate gives 2.
    ''' </summary>
    Public Function Summarize() As Integer
        Dim summaryList As Text.StringBuilder = New Text.StringBuilder("Results: "), overallsummary As Integer = 0

        If _successCount > 0 Then
            overallsummary = 3
            summaryList.Append(_successCount.ToString).Append(" thread(s) successful.")
        End If

        If _duplicateCount > 0 Then
            overallsummary = 2
            summaryList.Append(_duplicateCount.ToString).Append(" thread(s) were duplicate from last process.")
        End If

        If _failCount > 0 Then
            ' Failures pull the code down to 2 when there were also successes, and to 0 otherwise.
            overallsummary = If(_successCount > 0, 2, 0)
            summaryList.Append(_failCount.ToString).Append(" thread(s) failed .")
        End If

        If _rejectCount > 0 Then
            ' Rejects set the code to 1 only when nothing succeeded or failed. For example, 5
            ' successes, 2 failures and 1 reject give 3, then 2, and the code stays 2.
            overallsummary = If(_successCount = 0 AndAlso _failCount = 0, 1, overallsummary)
            summaryList.Append(_rejectCount.ToString).Append(" thread(s) rejected.")
        End If

        ' Lost threads add text to the summary but never change the returned code.
        If LostThreadCount > 0 Then
            summaryList.Append((LostThreadCount).ToString).Append(" thread(s) were lost during process.")
        End If

        _summary = summaryList.ToString
        summaryList.Length = 0

        Return overallsummary
    End Function

    Private _totalThreadCount As Integer = 0
    Private _successCount As Integer = 0
    Private _failCount As Integer = 0
    Private _rejectCount As Integer = 0
    Private _duplicateCount As Integer = 0


    ''' <summary>
    ''' Each call adds one message and raises exactly one tally. The exception text is kept only for
    ''' failures, where it goes to the debugger output and to a new ExceptionListItem.
    ''' </summary>
    Public Sub Log(ByVal logStatus As logstatus, ByVal linkID As String, Optional ByRef exception As String = "")

        If logStatus = logstatus.success Then
            Debugger.Log(1, "success", String.Format("Item {0} successfully added {1}", linkID, vbCrLf))
            Me.message.Add(String.Format("Item {0} successfully added", linkID))
            _successCount += 1
        ElseIf logStatus = logstatus.duplicate Then
            Debugger.Log(2, "duplicate", String.Format("Item {0} has been alraedy been added or used. (duplicate) {1}", linkID, vbCrLf))
            Me.message.Add(String.Format("Item {0} has been alraedy been added or used. (duplicate)", linkID))
            _duplicateCount += 1
        ElseIf logStatus = logstatus.Reject Then
            Debugger.Log(3, "rejected", String.Format("Item {0} has been rejected. {1}", linkID, vbCrLf))
            Me.message.Add(String.Format("Item {0} has been rejected. ", linkID))
            _rejectCount += 1
        Else
            ' Every status that is not success, duplicate or Reject lands here, which includes
            ' failed and systemException.
            _failCount += 1
            Debugger.Log(6, "Exception", String.Format("Item {0} has failed to be processed. Check Exceptions Log. {1}{2} ", linkID, exception, vbCrLf))
            Me.message.Add(String.Format("Item {0} has failed to be processed. Check Exceptions Log", linkID))
            Me.Exceptions.Add(New ExceptionListItem(linkID, exception))
        End If


    End Sub


End Class

#Region "Handlers"

''' <summary>
''' The parameterless constructor and the read-write properties let XmlSerializer create and fill
''' instances.
''' </summary>
<Serializable()> _
Public Class BlackListItem

    Public Sub New()
    End Sub

    Public Sub New(ByVal ID As String)
        _ItemID = ID
        ' The date is kept as a short date string in the current culture, taken when the item is
        ' created.
        _date = Now.ToShortDateString
    End Sub

    Private _ItemID As String

    Public Property ItemID() As String
        Get
            Return _ItemID
        End Get
        Set(ByVal value As String)
            _ItemID = value
        End Set
    End Property


    Private _date As String
    Public Property ItemDate() As String
        Get
            Return _date
        End Get
        Set(ByVal value As String)
            _date = value
        End Set
    End Property
End Class

''' <summary>
''' The record type publishExceptionLog serializes; like BlackListItem, it needs the empty
''' constructor for XmlSerializer.
''' </summary>
<Serializable()> _
Public Class ExceptionListItem
    Public Sub New()

    End Sub
    Public Sub New(ByVal newLinkID As String, ByVal newException As String)
        _linkID = newLinkID
        _exception = newException
    End Sub

    Private _linkID As String
    Public Property LinkID() As String
        Get
            Return _linkID
        End Get
        Set(ByVal value As String)
            _linkID = value
        End Set
    End Property

    Private _exception As String
    Public Property exception() As String
        Get
            Return _exception
        End Get
        Set(ByVal value As String)
            _exception = value
        End Set
    End Property
End Class

#End Region
