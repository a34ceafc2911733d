' Hosts one criteria panel at a time inside Panel1 and gives that panel this controller through
' LoadControls so it can call back. User actions go outward as events: Run and Publish clicks are
' raised as events, and PublishAlerts re-raises any value as threadalerts. Seed values come in
' through RaiseRepresentValueEvent, which hands them to the hosted panel's InitiateSeeds. A
' BlackLister is created on first request, writes to a file under a configured directory and is
' dropped after publishing.
Option Strict Off
Public Class CriteriaController
    Public Event threadalerts(ByVal val As Object)
    Private _panel As ICriteriaPanel = Nothing
    Private _seedPanel As Panel
    Private _objPanel As Panel
    Private _imgBox As PictureBox
    Private _labelBox As TextBox
    Private _blacklister As BlackLister
    Private _autoPublish As Boolean = False
    Public ReadOnly Property AutoPublish() As Boolean
        Get
            Return _autoPublish
        End Get
    End Property
    Public ReadOnly Property criteriaPanel() As ICriteriaPanel
        Get
            Return _panel
        End Get
    End Property
    Public Property SeedPanel() As Panel
        Get
            Return _seedPanel
        End Get
        Set(ByVal value As Panel)
            _seedPanel = value
        End Set
    End Property
    Public Property ImgBox() As PictureBox
        Get
            Return _imgBox
        End Get
        Set(ByVal value As PictureBox)
            _imgBox = value

        End Set
    End Property
    Public Property LabelBox() As TextBox
        Get
            Return _labelBox
        End Get
        Set(ByVal value As TextBox)
            _labelBox = value
        End Set
    End Property
    Public Property ObjPanel() As Panel
        Get
            Return _objPanel
        End Get
        Set(ByVal value As Panel)
            _objPanel = value
        End Set
    End Property
    Public Event RunButtonClicked()
    Public Event PublishButtonClicked()
    ''' <summary>
    ''' The old panel is cleared first so Panel1 holds a single panel, and LoadControls runs only
    ''' after _panel is set.
    ''' </summary>
    Public Sub AddCriteriaControlPanel(ByVal IControl As ICriteriaPanel)
        Me.ClearControls()
        Panel1.Controls.Add(IControl)
        _panel = IControl
        _panel.LoadControls(Me)

    End Sub
    Public Sub ClearSeedControls()

        ' Children are copied out before Clear so disposal does not change the collection being
        ' walked; with no children the array is empty and both loops are skipped.
        Dim allSeeds(_seedPanel.Controls.Count - 1) As Object
        For I As Integer = 0 To _seedPanel.Controls.Count - 1
            allSeeds(I) = _seedPanel.Controls(I)

        Next
        _seedPanel.Controls.Clear()
        For y As Integer = 0 To allSeeds.GetUpperBound(0)
            Dim seed As Object = allSeeds(y)
            allSeeds(y) = Nothing
            ' Late-bound call on Object, allowed because Option Strict is Off.
            seed.dispose()
            seed = Nothing

        Next

    End Sub
    Public Sub ClearControls()
        _panel = Nothing
        Panel1.Controls.Clear()
    End Sub
    Public Sub PublishAlerts(ByVal Val As Object)
        RaiseEvent threadalerts(Val)


    End Sub
    Public Sub PublishBlackListLogs()
        If _blacklister IsNot Nothing Then
            _blacklister.publishBlacklist()
        End If
        ' Reset even when there was nothing to publish, so the next StartBlackLister builds a
        ' fresh instance.
        _blacklister = Nothing


    End Sub
    Private Sub RunButtonHasBeenClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If _panel IsNot Nothing Then
            ' Run, Publish and the auto-publish box are locked and the clipboard is emptied before
            ' listeners hear about the run.
            Button1.Enabled = False
            btnPublish.Enabled = False

            chkAutoPublish.Enabled = False
            Clipboard.Clear()
            RaiseEvent RunButtonClicked()

        End If

    End Sub
    Private Sub PublishButtonHasBeenClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPublish.Click
        If _objPanel IsNot Nothing Then
            RaiseEvent PublishButtonClicked()

        End If
    End Sub
    Public Sub RaiseRepresentValueEvent(ByVal vals() As Object, ByVal init As Boolean)
        If _panel IsNot Nothing Then
            Dim viewseed As seed = _panel.InitiateSeeds(vals, init, SeedPanel, ObjPanel)
            ' Only non-initial calls with at least four values qualify; the fourth value (index 3)
            ' is converted to a string, so a three-value array skips this step.
            If init = False AndAlso vals.Length >= 4 AndAlso viewseed IsNot Nothing Then
                'their is a backlist record
                criteriaPanel.CreateScratchUnit(viewseed, Nothing, Nothing, Nothing, Nothing, CStr(vals(3)), False)

            End If
        End If


    End Sub
    Public Sub ClearPanel()
        If _panel IsNot Nothing Then
            _panel.ClearSeeds(SeedPanel)

        End If


    End Sub
    Public Function StartBlackLister() As BlackLister

        ' The setting is joined to the file name with no separator added, so it must end in a
        ' backslash for the XML file to land inside the created directory.
        If Not System.IO.Directory.Exists(Configuration.ConfigurationManager.AppSettings("BackDoorBlackListPath")) Then
            System.IO.Directory.CreateDirectory(Configuration.ConfigurationManager.AppSettings("BackDoorBlackListPath"))

        End If
        ' Repeated calls return the same BlackLister until PublishBlackListLogs clears it.
        If _blacklister Is Nothing Then
            _blacklister = New BlackLister(String.Format("{0}BackDoorImagesScrubbed.xml", Configuration.ConfigurationManager.AppSettings("BackDoorBlackListPath")))
            Return _blacklister
        Else
            Return _blacklister
        End If

    End Function

    Private Sub chkAutoPublish_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoPublish.CheckedChanged
        ' Publish is hidden while auto-publish is on, and AutoPublish reports the same checked
        ' state.
        If chkAutoPublish.Checked = True Then
            btnPublish.Visible = False
        Else
            btnPublish.Visible = True


        End If
        _autoPublish = chkAutoPublish.Checked
    End Sub
End Class
