Imports System.Net
Imports System.Configuration
Imports System.Text.RegularExpressions

''' <summary>
''' The scratch unit of an apartment site: it takes the images of the seed's page, and with a
''' "SPIDER||" line also the page's links on the same site, each as a new seed.
''' </summary>
Public Class BackDoorScratchUnit
    Inherits ScratcherUnit

    ''' <summary>
    ''' BackDoorURLFormat is the setting whose format the seed's URL goes into.
    ''' </summary>
    Public Sub New(ByVal thisSeed As seed, ByVal bl As BlackLister, Optional ByVal htmlProxy As WebProxy = Nothing,
                   Optional ByVal secondaryproxy As WebProxy = Nothing, Optional ByVal thisbaseURL As String = "")
        MyBase.New(thisSeed, "BackDoorURLFormat", bl, htmlProxy, secondaryproxy, thisbaseURL)
    End Sub

    Default Public Overrides ReadOnly Property DocumentTagsToScan(ByVal doc As HtmlDocument, ByVal URL As String,
                                                                ByVal initPage As Boolean) As HtmlElementCollection()
        Get
            Dim tags As New List(Of HtmlElementCollection) From {doc.GetElementsByTagName("img")}
            If _isSpider Then tags.Add(doc.GetElementsByTagName("a"))
            CreateAndStartLogger(tags.Sum(Function(t) t.Count))
            Return tags.ToArray
        End Get
    End Property

    ''' <summary>
    ''' An img gives its address; an a, when spidering, gives "SUBSPIDER||link~site" for a link
    ''' to another page of the same site. Anything else, or a tag that can't be read, gives Nothing.
    ''' </summary>
    Public Overrides Function GetItemFromTag(ByRef arg As Object, ByVal url As String, initPage As Boolean,
                                             doc As HtmlDocument) As Object
        Try
            Dim tag As HtmlElement = arg
            If tag.TagName.ToLower = "img" Then Return New Uri(doc.Url, tag.GetAttribute("src")).AbsoluteUri
            Dim link As New Uri(doc.Url, tag.GetAttribute("href"))
            If tag.TagName.ToLower = "a" AndAlso link.Host = doc.Url.Host AndAlso
                link.GetLeftPart(UriPartial.Query) <> doc.Url.GetLeftPart(UriPartial.Query) Then
                Return String.Format("SUBSPIDER||{0}~{1}{2}", link.GetLeftPart(UriPartial.Query), url, If(_smartName <> String.Empty, ";" & _smartName, ""))
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A SUBSPIDER string is handed back as it is. An image is fetched and kept when it is at least
    ''' Min Width wide and Min Height high, and is then recorded for the blacklist.
    ''' </summary>
    Public Overrides Function AbstractHTMLObject(ByVal arg As String, ByVal site As String,
                                                 ByRef BlackListReturnString As String, ByRef errorcnt As Integer) As Object
        If arg.StartsWith("SUBSPIDER||") Then Return arg
        Try
            Dim img As Image = ResultObjectHelper.FetchImage(arg, SecondaryProxyObject)
            If img.Width < CInt(seedArgs(1)) OrElse img.Height < CInt(seedArgs(2)) Then Return Nothing
            img.Tag = New ImageDefinition(site, arg, _smartName)
            BlackListReturnString = String.Format("{0}_{1}", site, arg)
            Return img
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Overrides Sub CreateAndStartLogger(ByVal cnt As Integer)
        logger = NewLogger(_pageURL, cnt)
    End Sub

    ''' <summary>
    ''' A logger whose report and exception files go to the BackDoorLogPath folder, named after the
    ''' page and the time.
    ''' </summary>
    Friend Shared Function NewLogger(ByVal page As String, ByVal cnt As Integer) As ThreadLogger
        Dim folder As String = ConfigurationManager.AppSettings("BackDoorLogPath")
        IO.Directory.CreateDirectory(folder)
        Dim name As String = String.Format("{0}{1}_{2:yyyyMMddHHmmssfff}", folder, Regex.Replace(page, "[^\w.]+", "_"), Now)
        Return New ThreadLogger(name & ".log", name & "_exceptions.xml", cnt)
    End Function

    Public Overrides Sub handleNoElements(ByVal URL As String, ByRef obj As List(Of Object), ByVal errorcnt As Integer)
        logger.message.Add(String.Format("{0} holds nothing usable: {1} element(s) left out", URL, errorcnt))
    End Sub
End Class
