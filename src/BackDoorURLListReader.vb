''' <summary>
''' Reads a URL list file of the site-list folder into a list box, one URL a line, and makes the
''' list box ready for selecting.
''' </summary>
Public Class BackDoorURLListReader
    Private _list As ListBox
    Private _file As String

    Public Sub New(ByVal list As ListBox, ByVal fileName As String, ByVal folder As String)
        _list = list
        _file = IO.Path.Combine(folder, fileName)
    End Sub

    Public Sub AbstractUrls()
        _list.Items.Clear()
        For Each line As String In IO.File.ReadAllLines(_file)
            If line.Trim <> String.Empty Then _list.Items.Add(line.Trim)
        Next
        _list.Enabled = True
    End Sub
End Class
