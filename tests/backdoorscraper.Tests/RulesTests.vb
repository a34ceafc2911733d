''' <summary>
''' Checks the summary code and text that ThreadLogger gives for a set of logged statuses, and the
''' text and percent of a seed control as its status changes. Summarized makes a logger for a given
''' thread count, logs each status for one item, and returns the code and text. The seed test runs
''' on the UI thread because seed is a control.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Logs with the names that ScratcherUnit uses and returns Summarize's code and text.
    ''' </summary>
    Private Shared Function Summarized(ByVal threads As Integer, ByVal ParamArray statuses() As ThreadLogger.logstatus) As Tuple(Of Integer, String)
        Dim logger As New ThreadLogger("report.log", "exceptions.xml", threads)
        For Each status As ThreadLogger.logstatus In statuses
            logger.Log(status, "item")
        Next
        ' Tuple.Create's arguments are evaluated left to right, so Summarize runs before Summary
        ' is read.
        Return Tuple.Create(logger.Summarize(), logger.Summary)
    End Function

    <Fact>
    Public Sub SummarizeGivesTheColourCodeOfWhatWasLogged()
        Dim ok = ThreadLogger.logstatus.succeeded, fault = ThreadLogger.logstatus.systemException
        Dim reject = ThreadLogger.logstatus.notTarget, duplicate = ThreadLogger.logstatus.OutofTargetRange
        ' With no threads and nothing logged, the code is 0.
        Assert.Equal(0, Summarized(0).Item1)
        ' These are the expected codes. Success alone, or with a notTarget reject, gives 3.
        ' Success with a duplicate (OutofTargetRange) or a systemException gives 2. A duplicate
        ' without success gives 1. A fault with a reject gives 0.
        Assert.Equal(3, Summarized(2, ok, ok).Item1)
        Assert.Equal(3, Summarized(2, ok, reject).Item1)
        Assert.Equal(2, Summarized(2, ok, duplicate).Item1)
        Assert.Equal(2, Summarized(2, ok, fault).Item1)
        Assert.Equal(0, Summarized(2, fault, reject).Item1)
        Assert.Equal(1, Summarized(2, duplicate, reject).Item1)
        ' There are 10 threads and 8 logs: 6 successful, 1 duplicate and 1 failed. The remaining
        ' 10 − 8 = 2 appear as lost.
        Dim lost = Summarized(10, ok, ok, ok, ok, ok, ok, duplicate, fault)
        Assert.Equal("Results: 6 thread(s) successful.1 thread(s) were duplicate from last process.1 thread(s) failed .2 thread(s) were lost during process.", lost.Item2)
        ' Logging more items than threads must not produce a lost sentence.
        Assert.DoesNotContain("lost", Summarized(1, ok, ok).Item2)
    End Sub

    <Fact>
    Public Sub SeedStaysFailedAndShowsItsThreadCountOnce()
        Workspace.Ui(Sub()
                         Dim unit As New seed("Job", New String() {"url"}, Nothing)
                         ' A percent of -4 is expected to show as "4 threads" in SeedDesc, while
                         ' percent itself reads back as 0.
                         unit.percent = -4
                         Assert.Equal("Job (4 threads) : Initialized", unit.SeedDesc)
                         Assert.Equal(0, unit.percent)
                         unit.Status = seed.seedStatus.failed
                         ' Once the seed has failed, a later Completed must not change the text to
                         ' Completed. The thread count must still appear only once.
                         unit.Status = seed.seedStatus.Completed
                         Assert.Equal("Job (4 threads) : Failed", unit.SeedDesc)
                     End Sub)
    End Sub
End Class
