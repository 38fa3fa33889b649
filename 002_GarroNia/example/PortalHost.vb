''' <summary>
''' Plays the host program's part: starts the browser, signs in to the portal, and sets the two
''' globals that the GST functions read. The portal's session cookies go to the web functions as a
''' dictionary with Count, Keys, Item and Items, as the host hands them on.
''' </summary>
Public Class PortalHost
    Implements IDisposable

    Public ReadOnly PortalUrl As String

    Public Sub New(p_PortalUrl As String)
        PortalUrl = p_PortalUrl
        Dim downloads As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
        Directory.CreateDirectory(downloads)

        Dim service = Chrome.ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver")
        service.SuppressInitialDiagnosticInformation = True
        Dim options As New Chrome.ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless=new", "--no-sandbox", "--disable-gpu", "--disable-background-networking", "--disable-component-update", "--disable-sync", "--no-first-run",
                             "--user-data-dir=" & Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")))
        options.AddUserProfilePreference("download.default_directory", downloads)
        options.AddUserProfilePreference("download.prompt_for_download", False)
        g_driver = New Chrome.ChromeDriver(service, options)
        g_driver.Navigate().GoToUrl(PortalUrl & "login")

        g_AppValidateDetJSONStr = "{""AutomationAPIs"": [" &
            "{""APIName"": ""GSTNoticeOrder"", ""ReportID"": 5007, ""URL"": """ & PortalUrl & "api/notices""}," &
            "{""APIName"": ""BankList"", ""ReportID"": 5008, ""URL"": """ & PortalUrl & "api/banks""}," &
            "{""APIName"": ""RemitBankList"", ""ReportID"": 5009, ""URL"": """ & PortalUrl & "api/remitbanks""}," &
            "{""APIName"": ""CreateChallan"", ""ReportID"": 5010, ""URL"": """ & PortalUrl & "api/challan""}]}"
    End Sub

    Public Function Cookies() As CookieDictionary
        Dim dict As New CookieDictionary
        For Each c In g_driver.Manage().Cookies.AllCookies
            dict(c.Name) = c.Value
        Next
        Return dict
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        g_driver.Quit()
    End Sub
End Class

Public Class CookieDictionary
    Inherits Dictionary(Of String, String)

    Public ReadOnly Property Items As String()
        Get
            Return Values.ToArray()
        End Get
    End Property
End Class
