Imports System.Net
Imports System.Configuration
Imports System.Text.RegularExpressions

''' <summary>
''' The search unit: it loads the search service's results page for the terms, and when it
''' completes writes the result links into the site-list folder as URL list files.
''' </summary>
Public Class GoogleApartmentsScratchUnit
    Inherits ScratcherUnit
    Implements ISearchUnit

    Private _search() As String
    Private _limitFile As Integer

    Public Sub New(ByVal Search() As String, Optional ByVal htmlProxy As WebProxy = Nothing,
                   Optional ByVal secondaryproxy As WebProxy = Nothing, Optional ByVal limitFile As Integer = 500)
        Me.New(New seed(String.Format("Search: {0}", String.Join(" ", Search)), New String() {Uri.EscapeDataString(String.Join(" ", Search))}, Nothing),
               Search, htmlProxy, secondaryproxy, limitFile)
    End Sub

    ''' <summary>
    ''' ApartmentSearchURL is the setting that holds the results URL, with {0} for the terms.
    ''' </summary>
    Private Sub New(ByVal searchSeed As seed, ByVal Search() As String, ByVal htmlProxy As WebProxy,
                    ByVal secondaryproxy As WebProxy, ByVal limitFile As Integer)
        MyBase.New(searchSeed, "ApartmentSearchURL", Nothing, htmlProxy, secondaryproxy)
        _search = Search
        _limitFile = limitFile
        AddHandler searchSeed.YouGotStuff, AddressOf WriteURLLists
    End Sub

    Default Public Overrides ReadOnly Property DocumentTagsToScan(ByVal doc As HtmlDocument, ByVal URL As String,
                                                                ByVal initPage As Boolean) As HtmlElementCollection()
        Get
            Dim links As HtmlElementCollection = doc.GetElementsByTagName("a")
            CreateAndStartLogger(links.Count)
            Return New HtmlElementCollection() {links}
        End Get
    End Property

    ''' <summary>
    ''' A result is a link whose address is absolute http or https; anything else gives Nothing.
    ''' </summary>
    Public Overrides Function GetItemFromTag(ByRef arg As Object, ByVal url As String, initPage As Boolean,
                                             doc As HtmlDocument) As Object
        Dim link As Uri = Nothing
        If Uri.TryCreate(CType(arg, HtmlElement).GetAttribute("href"), UriKind.Absolute, link) AndAlso
            (link.Scheme = Uri.UriSchemeHttp OrElse link.Scheme = Uri.UriSchemeHttps) Then Return link.AbsoluteUri
        Return Nothing
    End Function

    Public Overrides Function AbstractHTMLObject(ByVal arg As String, ByVal site As String,
                                                 ByRef BlackListReturnString As String, ByRef errorcnt As Integer) As Object
        Return arg
    End Function

    Public Overrides Sub CreateAndStartLogger(ByVal cnt As Integer)
        logger = BackDoorScratchUnit.NewLogger(_pageURL, cnt)
    End Sub

    Public Overrides Sub handleNoElements(ByVal URL As String, ByRef obj As List(Of Object), ByVal errorcnt As Integer)
        logger.message.Add(String.Format("{0} holds no result links", URL))
    End Sub

    ''' <summary>
    ''' Writes the links as files named after the terms, of at most limitFile lines each. No
    ''' link, no file.
    ''' </summary>
    Private Sub WriteURLLists(ByVal thisSeed As seed, ByVal objects As List(Of Object))
        If objects Is Nothing Then Exit Sub
        Dim folder As String = ConfigurationManager.AppSettings("BackDoorSiteList")
        IO.Directory.CreateDirectory(folder)
        Dim name As String = Regex.Replace(String.Join(" ", _search), "\W+", "_")
        For first As Integer = 0 To objects.Count - 1 Step _limitFile
            IO.File.WriteAllLines(String.Format("{0}{1}_{2}.txt", folder, name, first \ _limitFile + 1),
                                  objects.Skip(first).Take(_limitFile).Select(Function(link) link.ToString))
        Next
    End Sub
End Class
