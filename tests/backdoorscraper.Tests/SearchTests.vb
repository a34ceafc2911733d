Public Class SearchTests

    <Fact>
    Public Sub SearchWritesTheMatchingSitesIntoListFiles()
        Using work As New Workspace
            Dim harbor As String = work.Page("harbor.html", "<html><body><h1>Harbor apartments</h1></body></html>")
            Dim pier As String = work.Page("pier.html", "<html><body><p>Apartments by the <b>harbor</b> pier</p></body></html>")
            work.Page("maple.html", "<html><body><p>Maple apartments</p></body></html>")
            Dim window As Form1 = work.Open()
            Workspace.Ui(Sub()
                             window.txtSearch.Text = "harbor apartments"
                             window.btnSearch.PerformClick()
                         End Sub)
            Assert.True(Workspace.WaitFor(Function() work.Files("BackDoorSiteList", "harbor_apartments_*.txt").Length = 1))
            Assert.Equal(New String() {harbor, pier}, File.ReadAllLines(work.Files("BackDoorSiteList", "harbor_apartments_1.txt").Single))

            ' With limitFile:=2, three matches are expected to spread over two files that, read in
            ' name order, keep the found order.
            Workspace.Ui(Sub() backDoorApartmentLicenseObject.currentLicenseObject.currentSearchUnit(New String() {"Apartments"}, limitFile:=2).StartWorker())
            Assert.True(Workspace.WaitFor(Function() work.Files("BackDoorSiteList", "Apartments_*.txt").Length = 2))
            Assert.Equal(New String() {harbor, work.Root & "maple.html", pier}, work.Files("BackDoorSiteList", "Apartments_*.txt").OrderBy(Function(f) f).SelectMany(Function(f) File.ReadAllLines(f)))

            Workspace.Ui(Sub()
                             window.txtSearch.Text = "castle"
                             window.btnSearch.PerformClick()
                         End Sub)
            Assert.True(Workspace.WaitFor(Function() work.Files("BackDoorLogPath", "*castle*").Length > 0))
            ' The "castle" search finds nothing, so it only logs.
            Assert.Empty(work.Files("BackDoorSiteList", "castle*"))
        End Using
    End Sub
End Class
