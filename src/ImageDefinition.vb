''' <summary>
''' Where an image came from: the site scanned, the image's address, and dir, the sub-folder of
''' the images folder it is saved into.
''' </summary>
Public Class ImageDefinition
    Public site As String
    Public filename As String
    Public dir As String

    ''' <summary>
    ''' dir is the name given after ";" in a "url;name" list line, else the site's host.
    ''' </summary>
    Public Sub New(ByVal site As String, ByVal filename As String, ByVal smartName As String)
        Me.site = site
        Me.filename = filename
        Me.dir = If(smartName <> String.Empty, smartName, New Uri(site).Host)
    End Sub
End Class
