''' <summary>
''' A criteria module: the user control that CriteriaController hosts, which makes the seeds and
''' their scratch units.
''' </summary>
Public Interface ICriteriaPanel
    Sub LoadControls(mainController As CriteriaController)
    Function InitiateSeeds(args() As Object, init As Boolean, ByRef seedPanel As Panel, objPanel As Panel) As seed
    Sub ClearSeeds(seedPanel As Panel)
    Function CreateScratchUnit(seed As seed, ByRef bl As BlackLister, htmlproxy As Net.WebProxy, picProxy As Net.WebProxy, ByVal lastseed As Object, Optional baseURL As String = "", Optional resetSeedCount As Boolean = False) As ScratcherUnit
End Interface

''' <summary>
''' A scratch unit: it loads one seed's page and gathers what its tags give.
''' </summary>
Public Interface IScratchUnit
    Default ReadOnly Property DocumentTagsToScan(doc As HtmlDocument, URL As String, initPage As Boolean) As HtmlElementCollection()
    ReadOnly Property seedArgs As Object()
    Property ThisIsLastSeed As Boolean
    ReadOnly Property scratchunit As ScratcherUnit
    Function GetItemFromTag(ByRef arg As Object, url As String, initPage As Boolean, doc As HtmlDocument) As Object
    Sub StartWorker(Optional lastseedstarted As seed = Nothing)
End Interface

''' <summary>
''' A search unit: a scratch unit that turns search terms into URL list files.
''' </summary>
Public Interface ISearchUnit
    Inherits IScratchUnit
End Interface
