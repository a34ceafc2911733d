Imports System.Configuration

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test of the program stands on: the program's windows run on one UI thread, as
''' Windows Forms under Mono wants; each test works in a folder of its own, where the program's
''' folder settings point; the pages of its site are served on 127.0.0.1 by the site stand-in,
''' on the port of the search setting.
''' </summary>
Public Class Workspace
    Implements IDisposable

    Private Shared ReadOnly _ui As SynchronizationContext = StartUiThread()
    Public ReadOnly Folder As String
    Public ReadOnly Root As String
    Private ReadOnly _server As searchserver.SiteServer

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(Folder, "site"))
        Environment.CurrentDirectory = Folder
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("ApartmentSearchURL")).Port
        Root = String.Format("http://127.0.0.1:{0}/", port)
        _server = New searchserver.SiteServer(port, Path.Combine(Folder, "site"))
    End Sub

    Private Shared Function StartUiThread() As SynchronizationContext
        Dim context As SynchronizationContext = Nothing
        Dim ready As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 context = New WindowsFormsSynchronizationContext()
                                 SynchronizationContext.SetSynchronizationContext(context)
                                 ready.Set()
                                 Application.Run()
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ready.WaitOne()
        Return context
    End Function

    Public Shared Function Ui(Of T)(ByVal work As Func(Of T)) As T
        Dim result As T
        _ui.Send(Sub(state) result = work(), Nothing)
        Return result
    End Function

    Public Shared Sub Ui(ByVal work As Action)
        _ui.Send(Sub(state) work(), Nothing)
    End Sub

    ''' <summary>
    ''' Runs the work on the UI thread without waiting for it, as for a click that opens a
    ''' message box.
    ''' </summary>
    Public Shared Sub Later(ByVal work As Action)
        _ui.Post(Sub(state) work(), Nothing)
    End Sub

    ''' <summary>
    ''' Waits until the condition, read on the UI thread, holds; False when the time runs out.
    ''' </summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until Ui(condition)
            If Now > deadline Then Return False
            Thread.Sleep(200)
        Loop
        Return True
    End Function

    Public Function Page(ByVal name As String, ByVal html As String) As String
        File.WriteAllText(Path.Combine(Folder, "site", name), html)
        Return Root & name
    End Function

    Public Sub Picture(ByVal name As String, ByVal width As Integer, ByVal height As Integer)
        Using img As New Bitmap(width, height), drawing As Graphics = Graphics.FromImage(img)
            drawing.Clear(Color.FromArgb(name.GetHashCode() Or &HFF000000))
            img.Save(Path.Combine(Folder, "site", name), Imaging.ImageFormat.Png)
        End Using
    End Sub

    Public Sub ListFile(ByVal name As String, ByVal ParamArray lines() As String)
        Dim listFolder As String = Path.Combine(Folder, ConfigurationManager.AppSettings("BackDoorSiteList"))
        Directory.CreateDirectory(listFolder)
        File.WriteAllLines(Path.Combine(listFolder, name), lines)
    End Sub

    Public Function Files(ByVal setting As String, ByVal pattern As String) As String()
        Dim settingFolder As String = Path.Combine(Folder, ConfigurationManager.AppSettings(setting))
        If Not Directory.Exists(settingFolder) Then Return New String() {}
        Return Directory.GetFiles(settingFolder, pattern, SearchOption.AllDirectories)
    End Function

    ''' <summary>
    ''' Starts the program as its Sub Main does, and waits for its window to be the active one.
    ''' </summary>
    Public Function Open() As Form1
        Dim window As Form1 = Ui(Function()
                                     Dim started As Form1 = ScraperApplicationModule.StartApplication()
                                     started.Show()
                                     Return started
                                 End Function)
        Assert.True(WaitFor(Function() Form.ActiveForm Is window, 20), "the window did not become active")
        Return window
    End Function

    Public Shared Function Criteria(ByVal window As Form1) As ScrapeCriteriaPanel
        Return CType(window.CriteriaController1.criteriaPanel, ScrapeCriteriaPanel)
    End Function

    Public Shared Function Seeds(ByVal window As Form1) As String()
        Return Ui(Function() window.SeedPanel.Controls.OfType(Of seed).Select(Function(s) s.Text).ToArray)
    End Function

    Public Shared Function Thumbnails(ByVal window As Form1) As PictureBox()
        Return Ui(Function() window.ObjPanel.Controls.OfType(Of PictureBox).ToArray)
    End Function

    ''' <summary>
    ''' Grabs every URL of the list, presses Scratch and waits until the last seed has ended.
    ''' </summary>
    Public Shared Sub Scratch(ByVal window As Form1)
        Ui(Sub()
               Criteria(window).CheckBox1.Checked = True
               window.CriteriaController1.Button1.PerformClick()
           End Sub)
        Assert.True(WaitFor(Function() window.CriteriaController1.Button1.Enabled AndAlso
                                window.SeedPanel.Controls.OfType(Of seed).All(Function(s) s.Status = seed.seedStatus.Completed OrElse s.Status = seed.seedStatus.failed)),
                    "the seeds did not end")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(Sub()
               For Each window As Form In Application.OpenForms.Cast(Of Form).ToList
                   window.Close()
               Next
           End Sub)
        _server.Dispose()
        Environment.CurrentDirectory = Path.GetTempPath()
    End Sub
End Class
