' Part of the stand-in for the browser engine (see Engine.vb): the parsed page, held by
' HtmlAgilityPack. One class serves as the document and as its elements, and gives what Mono's
' HtmlDocument, HtmlElementCollection and HtmlElement ask of them for the program's calls. The
' rest throws NotSupportedException.
Imports HtmlAgilityPack

Namespace Mono.WebKit
    Public Class Node
        Implements IDocument, IElement

        Private ReadOnly _node As HtmlNode
        Private ReadOnly _url As String

        Private Sub New(node As HtmlNode, url As String)
            _node = node
            _url = url
        End Sub

        Public Shared Function Page(document As HtmlDocument, url As String) As Node
            Return New Node(document.DocumentNode, url)
        End Function

        ''' <summary>
        ''' The address kept here is the one that was asked for. When WebClient follows a redirect,
        ''' this value stays the first address, while a browser's document reports the address it
        ''' ended on.
        ''' </summary>
        Public ReadOnly Property Url As String Implements IDocument.Url
            Get
                Return _url
            End Get
        End Property

        ''' <summary>
        ''' The result is a list filled once, not a live collection as in the DOM, so elements added
        ''' later never show in it. The tag name is matched in lower case, and "*" finds no element
        ''' here, whereas the DOM returns every element for it.
        ''' </summary>
        Public Function GetElementsByTagName(name As String) As IElementCollection Implements IDocument.GetElementsByTagName, IElement.GetElementsByTagName
            Dim found As New ElementCollection
            For Each element As HtmlNode In _node.Descendants(name.ToLower)
                found.Add(New Node(element, _url))
            Next
            Return found
        End Function

        Public ReadOnly Property TagName As String Implements IElement.TagName
            Get
                Return _node.Name.ToUpper
            End Get
        End Property

        ''' <summary>
        ''' The attribute as the page writes it, entities decoded; "" when it is missing.
        ''' </summary>
        Public Function GetAttribute(name As String) As String Implements IElement.GetAttribute
            Return HtmlEntity.DeEntitize(_node.GetAttributeValue(name, ""))
        End Function

        Public Property OuterHTML As String Implements IElement.OuterHTML
            Get
                Return _node.OuterHtml
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function GetHashCode() As Integer Implements INode.GetHashCode, IDocument.GetHashCode, IElement.GetHashCode
            Return MyBase.GetHashCode()
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean Implements INode.Equals
            Return MyBase.Equals(obj)
        End Function

        ' Events that this engine never raises.
        Public Event NodeEvents As NodeEventHandler Implements INode.Click, INode.DoubleClick, INode.KeyDown, INode.KeyPress,
            INode.KeyUp, INode.MouseDown, INode.MouseEnter, INode.MouseLeave, INode.MouseMove, INode.MouseOver, INode.MouseUp,
            INode.OnFocus, INode.OnBlur
        Public Event LoadStopped As EventHandler Implements IDocument.LoadStopped

        Public Property Text As String Implements INode.Value, INode.LocalName, IDocument.ActiveLinkColor, IDocument.Background,
            IDocument.BackColor, IDocument.Charset, IDocument.Cookie, IDocument.Domain, IDocument.ForeColor, IDocument.LinkColor,
            IDocument.Title, IDocument.VisitedLinkColor, IElement.InnerText, IElement.InnerHTML, IElement.OuterText, IElement.Style
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Property Measure As Integer Implements IElement.ClientWidth, IElement.ClientHeight, IElement.ScrollHeight,
            IElement.ScrollWidth, IElement.ScrollLeft, IElement.ScrollTop, IElement.OffsetHeight, IElement.OffsetWidth,
            IElement.OffsetLeft, IElement.OffsetTop, IElement.TabIndex
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As Integer)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Property Disabled As Boolean Implements IElement.Disabled
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As Boolean)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Elements As IElementCollection Implements IDocument.Anchors, IDocument.Applets, IDocument.Forms,
            IDocument.Images, IDocument.Links, IElement.All, IElement.Children
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Element As IElement Implements IDocument.Active, IDocument.Body, IDocument.DocumentElement,
            IElement.OffsetParent
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Relative As INode Implements INode.FirstChild, INode.LastChild, INode.Next, INode.Parent, INode.Previous
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Attributes As IAttributeCollection Implements INode.Attributes
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property ChildNodes As INodeList Implements INode.ChildNodes
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Owner As IDocument Implements INode.Owner
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Type As NodeType Implements INode.Type
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property AccessibleObject As IntPtr Implements INode.AccessibleObject
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property DocType As IDocumentType Implements IDocument.DocType
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Implementation As IDOMImplementation Implements IDocument.Implementation
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Stylesheets As IStylesheetList Implements IDocument.Stylesheets
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property Window As IWindow Implements IDocument.Window
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public ReadOnly Property ContentStream As IO.Stream Implements IElement.ContentStream
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Function ChangeChildren(node As INode, other As INode) As INode Implements INode.InsertBefore, INode.ReplaceChild
            Throw New NotSupportedException()
        End Function

        Public Function ChangeChild(node As INode) As INode Implements INode.RemoveChild, INode.AppendChild
            Throw New NotSupportedException()
        End Function

        Public Function AppendChild(element As IElement) As IElement Implements IElement.AppendChild
            Throw New NotSupportedException()
        End Function

        Public Sub Unsupported(text As String) Implements INode.FireEvent, IDocument.Write
            Throw New NotSupportedException()
        End Sub

        Public Sub Unsupported() Implements IElement.Blur, IElement.Focus
            Throw New NotSupportedException()
        End Sub

        Public Sub ScrollIntoView(alignWithTop As Boolean) Implements IElement.ScrollIntoView
            Throw New NotSupportedException()
        End Sub

        Public Sub SetAttribute(name As String, value As String) Implements IElement.SetAttribute
            Throw New NotSupportedException()
        End Sub

        Public Function HasAttribute(name As String) As Boolean Implements IElement.HasAttribute
            Throw New NotSupportedException()
        End Function

        Public Function InvokeScript(script As String) As String Implements IDocument.InvokeScript
            Throw New NotSupportedException()
        End Function

        Public Function FindElement(name As String) As IElement Implements IDocument.CreateElement, IDocument.GetElementById
            Throw New NotSupportedException()
        End Function

        Public Function GetElement(x As Integer, y As Integer) As IElement Implements IDocument.GetElement
            Throw New NotSupportedException()
        End Function

        Public Function CreateAttribute(name As String) As IAttribute Implements IDocument.CreateAttribute
            Throw New NotSupportedException()
        End Function

        Public Sub EventHandlers(name As String, handler As EventHandler) Implements INode.AttachEventHandler, INode.DetachEventHandler
            Throw New NotSupportedException()
        End Sub

        Public Sub EventHandlers(name As String, handler As [Delegate]) Implements INode.AttachEventHandler, INode.DetachEventHandler
            Throw New NotSupportedException()
        End Sub
    End Class

    ''' <summary>
    ''' The elements that GetElementsByTagName finds, in page order.
    ''' </summary>
    Public Class ElementCollection
        Inherits ArrayList
        Implements IElementCollection

        Public Property Element(index As Integer) As IElement Implements IElementCollection.Item
            Get
                Return CType(MyBase.Item(index), IElement)
            End Get
            Set(value As IElement)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Property NodeAt(index As Integer) As INode Implements INodeList.Item
            Get
                Return Element(index)
            End Get
            Set(value As INode)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function GetHashCode() As Integer Implements IElementCollection.GetHashCode, INodeList.GetHashCode
            Return MyBase.GetHashCode()
        End Function
    End Class
End Namespace
