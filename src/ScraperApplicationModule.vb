''' <summary>
''' The program's start: it sets up the current application with its licence object and opens
''' the main window.
''' </summary>
Public Module ScraperApplicationModule

    Public Class ScraperApplication
        Public ReadOnly MyLicense As ILicenseObject

        Public Sub New(license As ILicenseObject)
            MyLicense = license
        End Sub
    End Class

    Public currentScraperApplication As ScraperApplication

    ''' <summary>
    ''' Sets the current application up and makes the main window, which Main then runs.
    ''' </summary>
    Public Function StartApplication() As Form1
        currentScraperApplication = New ScraperApplication(backDoorApartmentLicenseObject.currentLicenseObject)
        Return New Form1
    End Function

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(StartApplication())
    End Sub
End Module
