Imports GstExample

''' <summary>Runs the GST portal's stand-in and plays the host that signs in to it.</summary>
Public NotInheritable Class SignedInPortal
    Implements IDisposable

    Private ReadOnly portal As Process
    Public ReadOnly Host As PortalHost

    Public Sub New()
        ' BaseDirectory ends with a separator, so the trailing slash is trimmed before each step
        ' up; otherwise the first GetDirectoryName would return the same folder. The loop climbs
        ' until it reaches the folder that holds the solution file.
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(root, "cyvoDex-GarroNia-BusyNetLib.slnx"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        Dim exe As String = Path.Combine(root, "stubs", "gst-portal", "bin", "Debug", "net48", "GstPortal.exe")
        ' The portal's URL is the value of the appSettings entry whose key is PortalUrl, read from
        ' the portal's own .config. It is then joined with paths such as "dashboard", so it is
        ' expected to end with a slash.
        Dim url As String = Xml.Linq.XDocument.Load(exe & ".config").Descendants("add").First(Function(a) a.Attribute("key").Value = "PortalUrl").Attribute("value").Value
        ' The portal runs under mono, without the shell, so that Kill in Dispose can end it.
        portal = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
        ' This polls the dashboard up to 100 times, 100 ms apart, about ten seconds in all. A
        ' WebException means the portal is not answering yet. After the last try, the constructor
        ' carries on whether or not the portal answered.
        For i As Integer = 1 To 100
            Try
                Using client As New Net.WebClient
                    client.DownloadString(url & "dashboard")
                End Using
                Exit For
            Catch ex As Net.WebException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Host = New PortalHost(url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The browser is quit first, while the portal is still running, and only then is the
        ' portal process killed.
        Host.Dispose()
        portal.Kill()
    End Sub
End Class

''' <summary>
''' xUnit builds one SignedInPortal for all tests of this class and disposes it after the last one,
''' so the portal and browser start only once.
''' </summary>
Public Class GstFunctionsTests
    Implements IClassFixture(Of SignedInPortal)

    Private ReadOnly host As PortalHost
    Private ReadOnly gst As New GSTFunctions2

    Public Sub New(p_Portal As SignedInPortal)
        host = p_Portal.Host
    End Sub

    ''' <summary>The running count of a report's API uses, as UpdateReportAPIUsageSumCounter keeps it.</summary>
    Private Function UsageCount(p_ReportID As Integer) As Long
        Dim file As String = Path.Combine(LogFolder(), "ReportAPIUsage.txt")
        If Not IO.File.Exists(file) Then Return 0
        ' Only the first line that starts with the report ID is read. If a report has lines for
        ' more than one status, the lines after the first are not counted.
        Dim line = IO.File.ReadAllLines(file).FirstOrDefault(Function(l) l.StartsWith(p_ReportID & "|"))
        Return If(line Is Nothing, 0, CLng(line.Split("|"c).Last()))
    End Function

    <Fact>
    Public Sub FetchGSTNoticeOrderDataAnswersThePortalsJson()
        Dim result As Object = Nothing
        ' Collection is 1-based and holds the report ID, the type, the period's start and end, and
        ' the API name. VB date literals are written month first.
        Dim search As New Collection From {5007, "Order", #11/1/2026#, #11/15/2026#, "GSTNoticeOrder"}
        ' The portal's message in result(2) becomes the assertion's message when the call fails.
        Assert.True(gst.FetchGSTNoticeOrderData(host.Cookies(), search, result), CStr(result(2)))
        Dim ids = JObject.Parse(result(1))("data").Select(Function(n) CStr(n("id")))
        ' Assert.Equal compares the sequences item by item, so the order of the notices in the
        ' portal's JSON matters.
        Assert.Equal({"ZA0712260000001", "ZA0712260000003", "ZA0712260000005", "ZA0712260000007"}, ids)

        ' An empty cookie dictionary means no session exists.
        Assert.False(gst.FetchGSTNoticeOrderData(New CookieDictionary, search, result))
        Assert.Equal("", result(1))
        Assert.Equal("User not logged in or session timed out.", result(2))

        ' An answer that is no JSON: the app validation details point the API at a page.
        Dim details As String = g_AppValidateDetJSONStr
        ' g_AppValidateDetJSONStr is shared by every test. The Finally restores it, so a failed
        ' assertion cannot leave the other tests pointed at the dashboard page.
        g_AppValidateDetJSONStr = details.Replace("api/notices", "dashboard")
        Try
            Assert.False(gst.FetchGSTNoticeOrderData(host.Cookies(), search, result))
            Assert.Equal("Unexpected response format. Kindly try again after some time.", result(2))
        Finally
            g_AppValidateDetJSONStr = details
        End Try
    End Sub

    <Fact>
    Public Sub DownloadGSTNoticeOrderPDFFindsTheNoticeOnALaterPage()
        Dim before As Long = UsageCount(5012)
        Dim result As Object = Nothing
        ' This call takes no cookies. Its items are the report ID, date, type and order ID, and
        ' result(1) is the path of the downloaded file.
        Assert.True(gst.DownloadGSTNoticeOrderPDF(New Collection From {5012, #11/22/2026#, "Order", "ZA0712260000011"}, result), CStr(result(2)))
        Assert.EndsWith("ZA0712260000011.pdf", result(1))
        Assert.Contains("Notice ZA0712260000011", File.ReadAllText(result(1)))
        File.Delete(result(1))
        Assert.Equal(before + 1, UsageCount(5012))

        Assert.False(gst.DownloadGSTNoticeOrderPDF(New Collection From {5012, #11/22/2026#, "Order", "ZA0000000000000"}, result))
        ' The message writes the date day first, although the literal above is written month
        ' first.
        Assert.Equal("File Not found: Order ID ZA0000000000000, Date 22/11/2026", result(2))
        ' A failed lookup leaves the count that UsageCount reads unchanged.
        Assert.Equal(before + 1, UsageCount(5012))
    End Sub

    <Fact>
    Public Sub BankListsComeFromThePortal()
        Dim before As Long = UsageCount(5008)
        Dim result As New Collection
        Assert.True(gst.GetBankList4Challan(host.Cookies(), New Collection From {5008, "BankList"}, result), CStr(result(2)))
        ' JArray is 0-based, so index 1 is the second bank, while result(1) is the first item of
        ' the 1-based Collection.
        Assert.Equal("HDFC Bank", CStr(JArray.Parse(result(1))(1)("bankName")))
        Assert.Equal(before + 1, UsageCount(5008))

        result = New Collection
        Assert.True(gst.GetRemitBankList4Challan(host.Cookies(), New Collection From {5009, "RemitBankList"}, result), CStr(result(2)))
        Assert.Equal(2, JArray.Parse(result(1)).Count)

        result = New Collection
        Assert.False(gst.GetBankList4Challan(host.Cookies(), New Collection From {5008, "NoSuchList"}, result))
        Assert.Equal("", result(1))
        ' The details JSON has no API by this name for report 5008, so the lookup fails with this
        ' message and result(1) stays empty.
        Assert.Equal("Automation API NoSuchList (report 5008) not found in the app validation details.", result(2))
    End Sub

    <Fact>
    Public Sub CreateChallanAnswersTheCreatedChallanAndDownloadChlnPDFGetsIt()
        Dim before As Long = UsageCount(5010)
        Dim result As New Collection
        Dim challan As String = "{""gstin"": ""07AAACB1234C1Z5"", ""amount"": 2500}"
        Assert.True(gst.CreateChallan(host.Cookies(), New Collection From {5010, "CreateChallan", challan}, result), CStr(result(2)))
        Dim created = JObject.Parse(result(1))
        Assert.Equal(2500, CInt(created("amount")))
        ' A CPIN is 2612 followed by ten digits, 14 digits in all.
        Assert.Matches("^2612\d{10}$", CStr(created("cpin")))
        Assert.Equal(before + 1, UsageCount(5010))

        result = New Collection
        ' The only cookie is an AuthToken with a value that is not a live session.
        Dim expired As New CookieDictionary From {{"AuthToken", "expired"}}
        Assert.False(gst.CreateChallan(expired, New Collection From {5010, "CreateChallan", challan}, result))
        Assert.Equal("Session expired. Please login again.", result(2))

        result = New Collection
        ' DownloadChlnPDF takes no cookies, only the report ID and the CPIN, so it depends on
        ' CreateChallan above having made this challan.
        Assert.True(gst.DownloadChlnPDF(New Collection From {5011, CStr(created("cpin"))}, result), CStr(result(2)))
        Assert.EndsWith(CStr(created("cpin")) & ".pdf", result(1))
        Assert.Contains("Challan " & CStr(created("cpin")), File.ReadAllText(result(1)))
        File.Delete(result(1))
    End Sub
End Class
