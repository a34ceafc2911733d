''' <summary>
''' Turns the images that a seed hands back into the controls of the result panel.
''' </summary>
Public Class ResultObjectHelper

    ''' <summary>
    ''' With AutoPublish on, adds and returns a Label, which the caller fills in once the image is
    ''' saved. Otherwise adds and returns a thumbnail that holds the image, tagged with its
    ''' ImageDefinition, to wait for Publish.
    ''' </summary>
    Public Shared Function SaveImageForPublishing(ByVal img As Image, ByVal controller As CriteriaController, ByVal panel As Panel) As Control
        Dim holder As Control
        If controller.AutoPublish Then
            holder = New Label With {.AutoSize = True}
        Else
            holder = New PictureBox With {.Image = img, .Tag = img.Tag, .Size = New Size(100, 100), .SizeMode = PictureBoxSizeMode.Zoom}
        End If
        panel.Controls.Add(holder)
        Return holder
    End Function

    ''' <summary>
    ''' The image of an img element of the loaded document, fetched from its address.
    ''' </summary>
    Public Shared Function CreateImageFromHTMLCopy(ByVal document As HtmlDocument, ByVal element As HtmlElement) As Image
        Return FetchImage(New Uri(document.Url, element.GetAttribute("src")).AbsoluteUri, Nothing)
    End Function

    ''' <summary>
    ''' The image at the address, fetched through the proxy (none when it is Nothing).
    ''' </summary>
    Public Shared Function FetchImage(ByVal address As String, ByVal proxy As Net.WebProxy) As Image
        Using client As New Net.WebClient With {.Proxy = proxy}
            Return Image.FromStream(New IO.MemoryStream(client.DownloadData(address)))
        End Using
    End Function
End Class
