Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The list of images already taken, kept in an XML file between runs. The workers of several
''' seeds read and log it at once, so every use of the list is locked.
''' </summary>
Public Class BlackLister
    Private _file As String
    Private _items As New List(Of BlackListItem)

    Public Sub New(ByVal file As String)
        _file = file
        If System.IO.File.Exists(file) Then
            Using reader As New StreamReader(file)
                _items = CType(New XmlSerializer(GetType(List(Of BlackListItem))).Deserialize(reader), List(Of BlackListItem))
            End Using
        End If
    End Sub

    Public Function Itemexists(ByVal itemID As String) As Boolean
        SyncLock _items
            Return _items.Exists(Function(item) item.ItemID = itemID)
        End SyncLock
    End Function

    Public Sub Log(ByVal itemID As String)
        SyncLock _items
            _items.Add(New BlackListItem(itemID))
        End SyncLock
    End Sub

    Public Sub publishBlacklist()
        SyncLock _items
            Using writer As New StreamWriter(_file)
                Dim serializer As New XmlSerializer(GetType(List(Of BlackListItem)))
                serializer.Serialize(writer, _items)
            End Using
        End SyncLock
    End Sub
End Class
