' Stand-in for Windows' mshtml interop assembly, which no package serves: only the members that
' the program calls, so that ScratcherUnit.GetItemFromTag builds. Under Mono nothing implements
' them, since HtmlElement.DomElement always throws there.
Namespace mshtml
    Public Interface IHTMLElement
        ReadOnly Property style As IHTMLStyle
    End Interface

    Public Interface IHTMLStyle
        Property display As String
    End Interface
End Namespace
