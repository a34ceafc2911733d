''' <summary>
''' Checks Form1 right after start, when it is opened as Sub Main would open it. It covers the
''' window title and the criteria panel placed in the controller, the list file picked up from the
''' site-list folder, and ListBox1's selection counts and the seeds made from them. It also covers
''' the re-reading of list files when the drop-down opens, and the package size box that sets how
''' many URLs Grab First and Remove First take.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensTheWindowAndALoneListFileGivesItsSeeds()
        Using work As New Workspace
            ' A list file that is alone in the folder is expected to be chosen at once, with its
            ' lines filling ListBox1.
            work.ListFile("sites.txt", work.Root & "a.html", work.Root & "b.html")
            Dim window As Form1 = work.Open()
            Workspace.Ui(Sub()
                             Assert.Equal(backDoorApartmentLicenseObject.currentLicenseObject.Title, window.Text)
                             Dim criteria As ScrapeCriteriaPanel = Workspace.Criteria(window)
                             Assert.Same(criteria, window.CriteriaController1.Panel1.Controls(0))
                             Assert.Equal("sites.txt", criteria.FileList.Text)
                             ' The path is relative, so it resolves in the test's own folder,
                             ' which Workspace made the current directory.
                             Assert.True(Directory.Exists("BackDoorImages"))
                             Assert.Equal(New Object() {work.Root & "a.html", work.Root & "b.html"}, criteria.ListBox1.Items.Cast(Of Object))
                             Assert.True(criteria.ListBox1.Enabled)
                             criteria.ListBox1.SetSelected(0, True)
                             criteria.ListBox1.SetSelected(1, True)
                             ' Label5 shows the list count and the selected count. The Scratch
                             ' button is enabled once URLs are selected.
                             Assert.Equal("URL: 2    Selected: 2", criteria.Label5.Text)
                             Assert.True(window.CriteriaController1.Button1.Enabled)
                         End Sub)
            ' Each selection makes the seeds again, and a URL already seen gives none.
            Assert.Equal(1, Workspace.Seeds(window).Length)
            Assert.Contains("b.html", Workspace.Seeds(window)(0))
        End Using
    End Sub

    <Fact>
    Public Sub ListFilesAreReadAgainWhenTheDropDownOpens()
        Using work As New Workspace
            work.ListFile("first.txt", work.Root & "a.html")
            ' An empty list file still counts as a file in the drop-down. With two files, neither
            ' is picked, so ListBox1 stays empty.
            work.ListFile("empty.txt")
            Dim window As Form1 = work.Open()
            Workspace.Ui(Sub()
                             Dim criteria As ScrapeCriteriaPanel = Workspace.Criteria(window)
                             Assert.Equal(2, criteria.FileList.Items.Count)
                             Assert.Equal(0, criteria.ListBox1.Items.Count)
                             work.ListFile("later.txt", work.Root & "b.html", work.Root & "c.html")
                             ' Opening the drop-down re-reads the folder, which picks up
                             ' later.txt, written after start.
                             criteria.FileList.DroppedDown = True
                             criteria.FileList.DroppedDown = False
                             Assert.Equal(3, criteria.FileList.Items.Count)
                             criteria.FileList.SelectedItem = "later.txt"
                             Assert.Equal(2, criteria.ListBox1.Items.Count)
                             ' Choosing the empty file clears the URLs of the earlier choice.
                             criteria.FileList.SelectedItem = "empty.txt"
                             Assert.Equal(0, criteria.ListBox1.Items.Count)
                         End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PackageSizeIsClampedAndGrabsOrRemovesTheFirstUrls()
        Using work As New Workspace
            work.ListFile("sites.txt", work.Root & "a.html", work.Root & "b.html", work.Root & "c.html")
            Dim window As Form1 = work.Open()
            Workspace.Ui(Sub()
                             Dim criteria As ScrapeCriteriaPanel = Workspace.Criteria(window)
                             ' Each pair is the text typed and the count expected on both buttons.
                             ' A negative or non-numeric entry gives 5, and anything above 5000,
                             ' even beyond Integer range, gives 5000. "2.6" rounds to 3. The last
                             ' entry leaves the size at 2.
                             For Each entry In {({"-3", "5"}), ({"many", "5"}), ({"9000", "5000"}), ({"99999999999", "5000"}), ({"2.6", "3"}), ({"2", "2"})}
                                 criteria.TextBox3.Text = entry(0)
                                 Assert.Equal(String.Format("Grab First {0} ", entry(1)), criteria.CheckBox1.Text)
                                 Assert.Equal(String.Format("Remove First {0} ", entry(1)), criteria.Button1.Text)
                             Next
                             ' Grab First 2 selects the first two of three URLs and makes one seed
                             ' for each.
                             criteria.CheckBox1.Checked = True
                             Assert.Equal(2, window.SeedPanel.Controls.Count)
                             Assert.Equal("URL: 3    Selected: 2", criteria.Label5.Text)
                             ' Unchecking removes the seeds again.
                             criteria.CheckBox1.Checked = False
                             Assert.Equal(0, window.SeedPanel.Controls.Count)
                             ' Remove First 2 drops the first two URLs from the list, leaving
                             ' c.html.
                             criteria.Button1.PerformClick()
                             Assert.Equal(New Object() {work.Root & "c.html"}, criteria.ListBox1.Items.Cast(Of Object))
                         End Sub)
        End Using
    End Sub
End Class
