''' <summary>
''' What the program asks of a licence object: its window title, its criteria module and the
''' scratch and search units it makes.
''' </summary>
Public Interface ILicenseObject
    ReadOnly Property Title As String
    Function currentCriteriaModule() As ICriteriaPanel
    Function currentScratchInit(thisSeed As seed, url As String, bl As BlackLister, Optional htmlProxy As System.Net.WebProxy = Nothing, Optional secondaryproxy As System.Net.WebProxy = Nothing, Optional thisbaseURL As String = "") As IScratchUnit
    Function currentSearchUnit(Search() As String, Optional htmlProxy As System.Net.WebProxy = Nothing, Optional secondaryproxy As System.Net.WebProxy = Nothing, Optional limitFile As Integer = 500) As ISearchUnit
End Interface

''' <summary>
''' Base of the licence objects. A subclass shadows currentLicenseObject and keeps its instance
''' in _currentLicenseObject; callers reach the members below through ILicenseObject.
''' </summary>
Public MustInherit Class LicenseObject
    Implements ILicenseObject

    Protected Shared _currentLicenseObject As ILicenseObject

    Public Shared ReadOnly Property currentLicenseObject As ILicenseObject
        Get
            Return _currentLicenseObject
        End Get
    End Property

    Protected MustOverride ReadOnly Property Title As String Implements ILicenseObject.Title

    Protected MustOverride Function currentCriteriaModule() As ICriteriaPanel Implements ILicenseObject.currentCriteriaModule

    Protected MustOverride Function currentScratchInit(thisSeed As seed, url As String, bl As BlackLister, Optional htmlProxy As System.Net.WebProxy = Nothing, Optional secondaryproxy As System.Net.WebProxy = Nothing, Optional thisbaseURL As String = "") As IScratchUnit Implements ILicenseObject.currentScratchInit

    Protected MustOverride Function currentSearchUnit(Search() As String, Optional htmlProxy As System.Net.WebProxy = Nothing, Optional secondaryproxy As System.Net.WebProxy = Nothing, Optional limitFile As Integer = 500) As ISearchUnit Implements ILicenseObject.currentSearchUnit
End Class
