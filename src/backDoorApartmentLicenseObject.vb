''' <summary>
''' Overrides the base class's hooks to supply the title and the criteria, scrape and search objects
''' for one apartment-scraper setup, behind a lazily created shared instance. Each factory builds a
''' new object on every call, passing seeds, proxies and limits straight through.
''' </summary>
Public Class backDoorApartmentLicenseObject
    Inherits LicenseObject
    Public Sub New()


    End Sub
    ''' <summary>
    ''' Shadows hides the base property, so this version applies only when accessed through this
    ''' class; the first call fills the inherited shared field and later calls return that same
    ''' instance.
    ''' </summary>
    Public Shared Shadows ReadOnly Property currentLicenseObject As ILicenseObject
        Get
            If (_currentLicenseObject Is Nothing) Then
                _currentLicenseObject = New backDoorApartmentLicenseObject
            End If

            Return _currentLicenseObject
        End Get
    End Property

    Protected Overrides ReadOnly Property Title As String
        Get
            Return String.Format("Zenveren Apartment Site Scraper  {0}", My.Application.Info.Version.ToString)
        End Get
    End Property

    Protected Overrides Function currentCriteriaModule() As ICriteriaPanel
        Return New ScrapeCriteriaPanel
    End Function

    Protected Overrides Function currentScratchInit(thisSeed As seed, url As String, bl As BlackLister, Optional htmlProxy As System.Net.WebProxy = Nothing, Optional secondaryproxy As System.Net.WebProxy = Nothing, Optional thisbaseURL As String = "") As IScratchUnit
        Return New BackDoorScratchUnit(thisSeed, bl, htmlProxy, secondaryproxy, thisbaseURL)
    End Function

    Protected Overrides Function currentSearchUnit(Search() As String, Optional htmlProxy As System.Net.WebProxy = Nothing, Optional secondaryproxy As System.Net.WebProxy = Nothing, Optional limitFile As Integer = 500) As ISearchUnit
        ' When the caller omits limitFile, 500 is passed on.
        Return New GoogleApartmentsScratchUnit(Search, htmlProxy, secondaryproxy, limitFile)
    End Function
End Class
