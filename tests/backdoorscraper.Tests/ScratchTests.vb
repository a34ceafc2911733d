Public Class ScratchTests

    ''' <summary>
    ''' The tests expect two thumbnails from this page, so the 20×20 icon is the picture left out.
    ''' The first picture is linked relative to the page and the second rooted at the site.
    ''' </summary>
    Private Shared Function HomePage(ByVal work As Workspace, ByVal body As String) As String
        work.Picture("big1.png", 400, 300)
        work.Picture("big2.png", 350, 250)
        work.Picture("icon.png", 20, 20)
        Return work.Page("home.html", "<html><body><img src=""big1.png""><img src=""/big2.png""><img src=""icon.png"">" & body & "</body></html>")
    End Function

    <Fact>
    Public Sub ScratchShowsLargeImagesOnceAndTheBlacklistKeepsThemOut()
        Using work As New Workspace
            ' There are three list lines: the served page, a URL on port 1 with nothing listening,
            ' and a line with no scheme. Each gives a seed, in that order.
            work.ListFile("sites.txt", HomePage(work, ""), "http://127.0.0.1:1/down.html", "no-scheme.example")
            Dim window As Form1 = work.Open()
            Workspace.Scratch(window)
            Assert.Equal(2, Workspace.Thumbnails(window).Length)
            ' Three images make 3 threads. The two large ones succeed and the icon is rejected.
            Assert.Contains("Results: 2 thread(s) successful.1 thread(s) rejected.", Workspace.Seeds(window)(0))
            Assert.Contains("1 thread(s) failed", Workspace.Seeds(window)(1))
            Assert.EndsWith("no-scheme.example: Failed", Workspace.Seeds(window)(2))
            Assert.Equal("Seeds left: 0", Workspace.Ui(Function() window.lblSeedsLeft.Text))
            ' The unreachable URL's failure is written to an exceptions file whose name holds
            ' "down".
            Assert.Contains("URL site did not load", File.ReadAllText(work.Files("BackDoorLogPath", "*down*exceptions.xml").Single))
            Assert.Single(work.Files("BackDoorBlackListPath", "BackDoorImagesScrubbed.xml"))
            Workspace.Ui(Sub() window.Close())

            ' The second window in the same folder reads the blacklist written above.
            Dim again As Form1 = work.Open()
            ' The seeds start while another window is the active one, with focus following them.
            Dim other As Form = Workspace.Ui(Function() New Form)
            Workspace.Ui(Sub()
                             again.CheckBox1.Checked = True
                             other.Show()
                         End Sub)
            ' Scratching waits until the other form is active, so the seeds run while Form1 is not
            ' the active window.
            Assert.True(Workspace.WaitFor(Function() Form.ActiveForm Is other))
            Workspace.Scratch(again)
            Assert.Empty(Workspace.Thumbnails(again))
            ' Both large images were seen before, so they come back as duplicates and give no
            ' thumbnails.
            Assert.Contains("2 thread(s) were duplicate", Workspace.Seeds(again)(0))
        End Using
    End Sub

    <Fact>
    Public Sub SpiderLineAlsoTakesTheImagesOfLinkedPagesOfTheSite()
        Using work As New Workspace
            work.Picture("more.png", 320, 240)
            work.Page("more.html", "<html><body><img src=""more.png""><a href=""home.html"">back</a></body></html>")
            ' "SPIDER||" marks the line for spidering. The home page links one more page on the
            ' same site and one on another host. The expected counts (3 thumbnails, 2 seeds) show
            ' that only more.html is followed, and that its link back to home.html adds no seed.
            work.ListFile("sites.txt", "SPIDER||" & HomePage(work, "<a href=""more.html"">more</a><a href=""http://example.invalid/x.html"">away</a>"))
            Dim window As Form1 = work.Open()
            Workspace.Scratch(window)
            Assert.Equal(3, Workspace.Thumbnails(window).Length)
            Assert.Equal(2, Workspace.Seeds(window).Length)
            Assert.Contains("more.html", Workspace.Seeds(window)(1))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewDropAndPublishWriteTheKeptThumbnailsAsPng()
        Using work As New Workspace
            Dim home As String = HomePage(work, "")
            work.ListFile("sites.txt", home)
            Dim window As Form1 = work.Open()
            Workspace.Scratch(window)
            Dim thumbnails() As PictureBox = Workspace.Thumbnails(window)
            Workspace.Ui(Sub()
                             Dim criteria As ScrapeCriteriaPanel = Workspace.Criteria(window)
                             ' Which thumbnail holds which picture is inferred from the saved
                             ' image. The single PNG is 350×250, so thumbnails(1), the one left
                             ' enabled, is big2.png. Disabling thumbnails(0) clears its Tag, and
                             ' it is not published.
                             criteria.ExpandPicture(thumbnails(1), EventArgs.Empty)
                             Assert.Same(thumbnails(1).Image, window.ImgBox.Image)
                             Assert.Equal(home, window.LabelBox.Text)
                             criteria.DisablePicture(thumbnails(0), EventArgs.Empty)
                             Assert.Null(thumbnails(0).Tag)
                         End Sub)
            ' Publish opens a form, so the click is posted rather than sent. The test then waits
            ' for that form, closes it, and waits for ObjPanel to empty.
            Workspace.Later(Sub() window.CriteriaController1.btnPublish.PerformClick())
            Assert.True(Workspace.WaitFor(Function() Application.OpenForms.Count > 1))
            Workspace.Ui(Sub() Application.OpenForms.Cast(Of Form).Last.Close())
            Assert.True(Workspace.WaitFor(Function() window.ObjPanel.Controls.Count = 0))
            Dim saved As String = work.Files("BackDoorImages", "*.png").Single
            ' The image is saved in a folder named after the page's host.
            Assert.Equal("127.0.0.1", Path.GetFileName(Path.GetDirectoryName(saved)))
            Using img As Image = Image.FromFile(saved)
                Assert.Equal(New Size(350, 250), img.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AutoPublishWritesEachImageAsItArrivesIntoTheNamedFolder()
        Using work As New Workspace
            ' The ";harbor" suffix names the folder that auto-publish writes into. Each of the two
            ' large images is saved as it arrives, leaving a "File Saved" label in its place, in
            ' page order.
            work.ListFile("sites.txt", HomePage(work, "") & ";harbor")
            Dim window As Form1 = work.Open()
            Workspace.Ui(Sub() window.CriteriaController1.chkAutoPublish.Checked = True)
            Workspace.Scratch(window)
            Assert.Equal(2, work.Files("BackDoorImages", "*.png").Count(Function(file) file.Contains(Path.Combine("harbor", ""))))
            Dim labels() As String = Workspace.Ui(Function() window.ObjPanel.Controls.OfType(Of Label).Select(Function(l) l.Text).ToArray)
            Assert.Equal(2, labels.Length)
            Assert.All(labels, Sub(text) Assert.Contains("File Saved", text))
            Assert.Contains("big1.png", labels(0))
        End Using
    End Sub
End Class
