' A panel that lets the user pick a .txt site list from the BackDoorSiteList folder, loads its
' URLs into ListBox1 through BackDoorURLListReader, and turns the selected URLs into seeds through
' the CriteriaController. Each seed reports back through AddResults. That method renders HTML
' element copies into images, passes images to ResultObjectHelper, and sends strings containing
' "|" back to the controller as further seed requests. _seedcount tracks unfinished seeds:
' InitiateSeeds raises it, AddResults lowers it, and reaching zero re-enables the controller's
' publish controls. LoadControls must run first, because it sets the controller that every later
' step relies on.
Imports System.Drawing.Imaging
Imports System.Timers
Imports System.IO
Imports System.Configuration
Imports System.Threading

Public Class ScrapeCriteriaPanel
    Implements ICriteriaPanel
    ''' <summary>
    ''' Holds each URL that has already been seeded, lowercased and with "SUBSPIDER||" and "SPIDER"
    ''' removed. InitiateSeeds refuses any URL found here, and the shown code never removes entries,
    ''' so a URL yields at most one seed while the panel lives.
    ''' </summary>
    Private _URLmem As New List(Of String)()
    Private _controller As CriteriaController
    Private _resultPanel As Panel
    ''' <summary>
    ''' Number of leading ListBox1 items that CheckBox1 selects and Button1 removes; TextBox3 keeps
    ''' it between 0 and 5000.
    ''' </summary>
    Private _package As Integer = 2000
    ''' <summary>
    ''' Count of seeds created by InitiateSeeds whose AddResults call has not arrived yet.
    ''' </summary>
    Private _seedcount As Integer = 0
    Private _blackLister As BlackLister
    Private _reselect As Integer = 0
    Private _picpath As String
    Public ReadOnly Property seedsleft As Integer
        Get
            Return _seedcount
        End Get
    End Property
    Public ReadOnly Property Controller As CriteriaController
        Get
            Return _controller
        End Get
    End Property
    ''' <summary>
    ''' Creates the image folder if needed and lists the .txt file names from the site list folder.
    ''' Directory.CreateDirectory returns a DirectoryInfo, so both branches leave dir usable.
    ''' </summary>
    Private Sub BackDoorCriteria_Load(sender As Object, e As EventArgs) Handles Me.Load
        _picpath = ConfigurationManager.AppSettings("BackDoorImages")
        If Not Directory.Exists(_picpath) Then
            Directory.CreateDirectory(_picpath)
        End If

        Dim dir As DirectoryInfo
        If Not Directory.Exists(ConfigurationManager.AppSettings("BackDoorSiteList")) Then
            dir = Directory.CreateDirectory(ConfigurationManager.AppSettings("BackDoorSiteList"))
        Else
            dir = New DirectoryInfo(ConfigurationManager.AppSettings("BackDoorSiteList"))
        End If
        For Each file As FileInfo In dir.GetFiles("*.txt")
            FileList.Items.Add(file.Name)
        Next
    End Sub

    ''' <summary>
    ''' Runs with the panel disabled while it stores the controller and subscribes PublishObjects to
    ''' the controller's publish event.
    ''' </summary>
    Private Sub ICriteriaPanel_LoadControls(mainController As CriteriaController) Implements ICriteriaPanel.LoadControls
        Me.Enabled = False
        ListBox1.Enabled = False
        _controller = mainController
        AddHandler _controller.PublishButtonClicked, AddressOf PublishObjects


        ' With exactly one site file, selecting it fires FileList_SelectedIndexChanged and fills
        ' ListBox1. This happens before the ListBox1 handler below is attached, so filling the
        ' list starts no seeds.
        If FileList.Items.Count = 1 Then
            FileList.SelectedIndex = 0
        End If
        AddHandler ListBox1.SelectedValueChanged, AddressOf EmulateLoopFromValues
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' A width or height that fails to parse stays 0. Only the first raised item carries firstTime
    ''' True, so InitiateSeeds clears the seed panel and binds the result panel once; for example,
    ''' selecting "a" and "b" raises ("a", True) and then ("b", False).
    ''' </summary>
    Public Sub LoadSeeds()
        Dim w As Integer
        Dim h As Integer
        Dim firstTime As Boolean = True
        Int32.TryParse(TextBox1.Text, w)
        Int32.TryParse(TextBox2.Text, h)

        If ListBox1.SelectedItems.Count > 0 Then
            Controller.ClearSeedControls()
            _seedcount = 0
            For Each Item As String In ListBox1.SelectedItems
                If Controller IsNot Nothing Then
                    Controller.RaiseRepresentValueEvent(New Object() {Item, w, h}, firstTime)
                    firstTime = False
                End If
            Next
            Label5.Text = String.Format("URL: {0}    Selected: {1}", ListBox1.Items.Count, ListBox1.SelectedItems.Count) 
        Else
            Controller.ClearSeedControls()
        End If
    End Sub
    ''' <summary>
    ''' While CheckBox1 is checked, the selection changes made by its own loop are ignored here, and
    ''' CheckBox1_CheckedChanged calls LoadSeeds once instead.
    ''' </summary>
    Public Sub EmulateLoopFromValues()
        If CheckBox1.Checked = False Then LoadSeeds()
    End Sub
    ''' <summary>
    ''' Saves every tagged PictureBox in the result panel as a PNG, then disposes and removes all
    ''' result controls.
    ''' </summary>
    Sub PublishObjects()
        Dim cpath As String = ConfigurationManager.AppSettings("BackDoorImages")
        If Not Directory.Exists(cpath) Then
            Directory.CreateDirectory(cpath)
        End If
        ' c advances for every PictureBox, tagged or not, so the file indices can have gaps.
        Dim c As Integer = 0
        For Each member As System.Windows.Forms.Control In _resultPanel.Controls
            If TypeOf (member) Is PictureBox Then
                Dim bx As PictureBox = member
                If Not member.Tag Is Nothing Then
                    Dim sFile As String = String.Empty
                    Dim idef As ImageDefinition = member.Tag
                    If Not Directory.Exists(String.Format("{0}{1}", cpath, idef.dir)) Then
                        Directory.CreateDirectory(String.Format("{0}{1}", cpath, idef.dir))
                    End If
                    ' Folder and name are joined without a separator before idef.dir, so the
                    ' configured path needs a trailing separator: "C:\img\", dir "siteA", OADate
                    ' 45000.5 and c 3 give "C:\img\siteA/45000.5_3.png".
                    sFile = String.Format("{0}{3}/{1}_{2}.png", cpath, Now.ToOADate.ToString, c, idef.dir)
                    idef = Nothing
                    SyncLock New Object
                        Using copy As Image = bx.Image.Clone
                            copy.Save(sFile, ImageFormat.Png)
                        End Using
                    End SyncLock

                End If
                c += 1
                bx = Nothing
            End If
        Next
        ' Disposing a control removes it from its parent's Controls, so the loop walks a ToList
        ' snapshot rather than the live collection.
        For Each member As System.Windows.Forms.Control In _resultPanel.Controls.Cast(Of Control).ToList
            member.Dispose()
        Next
        _resultPanel.Controls.Clear()
        MsgBox("pictures saved")
    End Sub

    Public Sub ClearSeeds(seedPanel As Panel) Implements ICriteriaPanel.ClearSeeds
        seedPanel.Controls.Clear()
        _seedcount = 0
    End Sub

    ''' <summary>
    ''' init True clears the seed panel and adopts objPanel as the result panel, which AddResults
    ''' and PublishObjects both need. A URL that is already remembered returns Nothing and does not
    ''' change the count.
    ''' </summary>
    Public Function InitiateSeeds(args() As Object, init As Boolean, ByRef seedPanel As System.Windows.Forms.Panel, objPanel As Panel) As seed Implements ICriteriaPanel.InitiateSeeds
        If init Then

            seedPanel.Controls.Clear()
            _resultPanel = objPanel
        End If
        If Not _URLmem.Contains(args(0).ToString.Replace("SUBSPIDER||", "").Replace("SPIDER", "").ToLower) Then

            Dim sURL As String = args(0)
            Dim iwid As Integer = args(1)
            Dim ihgt As Integer = args(2)
            ' The seed receives the raw URL with its markers, plus width and height stored as
            ' strings; Not init is passed through as its last argument.
            Dim newSeed As seed = New seed(String.Format("backdoor Scan of  URL: {0}", sURL.Replace("SUBSPIDER||", "").Replace("SPIDER", "")), New String() {sURL, iwid, ihgt}, seedPanel, Not init)
            With newSeed
                AddHandler .YouGotStuff, AddressOf AddResults
                _seedcount += 1
            End With

            Controller.Button1.Enabled = True
            _URLmem.Add(sURL.Replace("SUBSPIDER||", "").Replace("SPIDER", "").ToLower)
            Return newSeed
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' shows the picture in the controller's preview box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ExpandPicture(sender As Object, e As System.EventArgs)
        ' The site label comes from the ImageDefinition stored in the image's Tag.
        Dim bx As PictureBox = DirectCast(sender, PictureBox)
        If Not bx.Image Is Nothing Then
            Controller.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
            Controller.ImgBox.Image = bx.Image
            Controller.LabelBox.Text = CType(bx.Image.Tag, ImageDefinition).site
        End If
        bx = Nothing
    End Sub

    ''' <summary>
    ''' disables the picture
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub DisablePicture(sender As Object, e As System.EventArgs)
        ' Clearing Tag as well as Image makes PublishObjects skip this box when saving. Clicks
        ' only have this effect while the controller's Button1 is enabled.
        If Controller.Button1.Enabled Then
            Dim bx As PictureBox = DirectCast(sender, PictureBox)
            bx.Image = Nothing
            bx.Tag = Nothing
            bx = Nothing
        End If
    End Sub

    ''' <summary>
    ''' recieve things and process accordingly
    ''' </summary>
    ''' <param name="thisSeed"></param>
    ''' <param name="resultObjects"></param>
    ''' <remarks></remarks>
    Public Sub AddResults(thisSeed As seed, resultObjects As List(Of Object))
        ' Each call settles one seed. Both the outer and the per-item handlers swallow their
        ' exceptions, so a failing item is skipped and the rest continue.
        Try
            If Not _resultPanel Is Nothing AndAlso Not resultObjects Is Nothing Then
                For Each retobj In resultObjects
                    Try
                        ' An Object() whose first element is an HtmlDocument is rendered into an
                        ' Image. Its third element becomes that image's Tag, which later code
                        ' reads as an ImageDefinition.
                        If TypeOf (retobj) Is Object() Then
                            If TypeOf (retobj(0)) Is HtmlDocument Then
                                Dim currentdoc As HtmlDocument = CType(retobj(0), HtmlDocument)
                                Dim currentElement As HtmlElement = retobj(1)
                                Dim ancestor As Object = retobj(2)
                                retobj = ResultObjectHelper.CreateImageFromHTMLCopy(currentdoc, currentElement)
                                retobj.Tag = ancestor

                            End If
                        End If
                        If TypeOf (retobj) Is Image Then
                            Dim holderObj As Object
                            ' The helper returns a Label when the image is to be saved at once,
                            ' and a PictureBox when it is to be shown for later publishing.
                            holderObj = ResultObjectHelper.SaveImageForPublishing(DirectCast(retobj, Image), _controller, _resultPanel)
                            If TypeOf (holderObj) Is Label Then
                                Dim ide As ImageDefinition = retobj.Tag
                                Dim compstr As String = "File Saved"
                                Dim sFile As String
                                Try
                                    If Not Directory.Exists(String.Format("{0}{1}", _picpath, ide.dir)) Then
                                        Directory.CreateDirectory(String.Format("{0}{1}", _picpath, ide.dir))
                                    End If
                                    ' The result panel's current control count serves as the file
                                    ' index here; the folder and separator rules are the same as
                                    ' in PublishObjects.
                                    sFile = String.Format("{0}{3}/{1}_{2}.png", _picpath, Now.ToOADate.ToString, _resultPanel.Controls.Count, ide.dir)

                                    SyncLock New Object
                                        Using copy As Image = retobj.Clone
                                            copy.Save(sFile, ImageFormat.Png)
                                        End Using
                                    End SyncLock
                                    retobj.Dispose()
                                    retobj = Nothing

                                Catch ex As Exception
                                    compstr = (String.Format("File Exception: {0}", ex.Message))
                                End Try
                                ' Shows site, file name and, on the next line, either "File Saved"
                                ' or the exception message.
                                DirectCast(holderObj, Label).Text = String.Format("{0} - {1}{2}{3} ", ide.site, ide.filename, vbCrLf, compstr)
                                ide = Nothing
                            Else
                                With DirectCast(holderObj, PictureBox)
                                    AddHandler .MouseEnter, AddressOf ExpandPicture
                                    AddHandler .MouseClick, AddressOf DisablePicture
                                End With

                                ' Pauses the calling thread 30 ms after each displayed picture.
                                System.Threading.Thread.Sleep(30)
                            End If
                        ElseIf TypeOf (retobj) Is String AndAlso retobj.ToString.Contains("|") Then
                            ' A string is split on "~": the first part becomes the new seed URL
                            ' and the second part the fourth argument, with the width and height
                            ' passed as raw text. For example, "a|b~c" raises {"a|b", w, h, "c"}.
                            ' A string without "~" throws on strarry(1), and the inner Catch skips
                            ' that item.
                            Dim strarry() As String = retobj.ToString.Split("~")
                            Controller.RaiseRepresentValueEvent(New Object() {strarry(0), TextBox1.Text, TextBox2.Text, strarry(1)}, False)
                        End If

                    Catch ex As Exception

                    End Try
                Next
            End If

            ' The guard keeps the count from going below zero when results arrive for seeds that
            ' are no longer counted.
            If _seedcount > 0 Then
                _seedcount -= 1
                _controller.PublishAlerts(_seedcount)
            End If
            ' Publishing opens only after the last seed finishes and at least one result control
            ' exists.
            If _resultPanel.Controls.Count > 0 And _seedcount = 0 Then
                _controller.btnPublish.Enabled = True
                _controller.chkAutoPublish.Enabled = True
            End If

            If _seedcount = 0 Then
                _controller.Button1.Enabled = True
                _controller.PublishBlackListLogs()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' restores ListBox1 to ready status
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ScratchURLS()
        ' Fills ListBox1 from the selected site file. With no selection, SelectedItem.ToString
        ' throws, and the error is shown in a message box.
        Try
            Dim tool As New BackDoorURLListReader(ListBox1, FileList.SelectedItem.ToString, ConfigurationManager.AppSettings("BackDoorSiteList"))
            tool.AbstractUrls()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the unit through the license's currentScratchInit, using the controller's
    ''' StartBlackLister and the given proxies and base URL. The worker is started with lastseed
    ''' before its scratchunit is returned.
    ''' </summary>
    Public Function CreateScratchUnit(seed As seed, ByRef bl As BlackLister, htmlproxy As Net.WebProxy, picProxy As Net.WebProxy, ByVal lastseed As Object, Optional baseURL As String = "", Optional resetSeedCount As Boolean = False) As ScratcherUnit Implements ICriteriaPanel.CreateScratchUnit
        With ScraperApplicationModule.currentScraperApplication.MyLicense.currentScratchInit(seed, String.Empty, _controller.StartBlackLister, htmlproxy, picProxy, baseURL)
            .StartWorker(lastseed)
            Return .scratchunit
        End With

    End Function

    ''' <summary>
    ''' Detaching the handler while the list is cleared and refilled keeps the selection reset from
    ''' reloading URLs.
    ''' </summary>
    Private Sub FileList_DropDown(sender As Object, e As EventArgs) Handles FileList.DropDown
        RemoveHandler FileList.SelectedIndexChanged, AddressOf FileList_SelectedIndexChanged
        Dim dir As DirectoryInfo
        If Not Directory.Exists(ConfigurationManager.AppSettings("BackDoorSiteList")) Then
            dir = Directory.CreateDirectory(ConfigurationManager.AppSettings("BackDoorSiteList"))
        Else
            dir = New DirectoryInfo(ConfigurationManager.AppSettings("BackDoorSiteList"))
        End If
        FileList.Items.Clear()
        For Each file As FileInfo In dir.GetFiles("*.txt")
            FileList.Items.Add(file.Name)
        Next
        AddHandler FileList.SelectedIndexChanged, AddressOf FileList_SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Reloads URLs only when a non-empty file name is selected.
    ''' </summary>
    Private Sub FileList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileList.SelectedIndexChanged
        Label5.Text = String.Format("URL: {0}    Selected: {1}", ListBox1.Items.Count, ListBox1.SelectedItems.Count)
        If FileList.SelectedIndex > -1 Then
            If Not FileList.SelectedItem.ToString = String.Empty Then ScratchURLS()
        End If
    End Sub

    ''' <summary>
    ''' Selects indices 0 through min(count, _package) - 1. With 10 items and a package of 2000,
    ''' that is indices 0 to 9; a package of 0 selects none. Unchecking clears the selection, which
    ''' reaches LoadSeeds with nothing selected, and then clears the panel.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            For t = 0 To Math.Min(ListBox1.Items.Count - 1, _package - 1)
                ListBox1.SelectedIndex = t
            Next
            LoadSeeds()
        Else
            ListBox1.SelectedIndex = -1
            Controller.ClearPanel()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Removes index 0 repeatedly, min(count, _package) times. Three items with a package of
        ' 2000 give mval 2 and three removals; an empty list gives -1 and none.
        Dim mval As Integer = Math.Min(ListBox1.Items.Count - 1, _package - 1)
        For t = 0 To mval
            ListBox1.Items.RemoveAt(0)
        Next
        Label5.Text = String.Format("URL: {0}    Selected: {1}", ListBox1.Items.Count, ListBox1.SelectedItems.Count)
      
    End Sub
    Private Sub updateLabels()
        Button1.Text = String.Format("Remove First {0} ", _package)
        CheckBox1.Text = String.Format("Grab First {0} ", _package)
    End Sub
    ''' <summary>
    ''' Negative values become 5, values above 5000 become 5000, fractions are rounded, and
    ''' non-numeric text becomes 5. A package of 0 makes CheckBox1 and Button1 act on no items.
    ''' </summary>
    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            ' Clamping to -1..5001 before CInt prevents overflow on huge input. CInt rounds halves
            ' to even, so "2.5" becomes 2 and "3.5" becomes 4.
            _package = CInt(Math.Max(Math.Min(CDbl(TextBox3.Text), 5001), -1))

            If _package < 0 Then
                _package = 5
            ElseIf _package > 5000 Then
                _package = 5000
            End If
            updateLabels()
        Else
            _package = 5
            updateLabels()
        End If
        
    End Sub
End Class
