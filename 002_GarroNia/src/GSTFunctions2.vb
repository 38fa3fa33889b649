' Automates GST portal tasks for a signed-in user in two ways: direct HTTP requests that replay
' the user's session cookies, and Selenium clicks through the portal's pages on the shared
' g_driver. Each HTTP method first gets its endpoint from
' CommonFunctions.GetAutomationAPIURLFromGWS, then copies the cookie dictionary into a
' CookieContainer scoped to that endpoint's host, sends one request and returns the raw response
' body. The browser methods open a menu path, find the wanted table row or link, click its
' download control and then take the newest downloaded file path. Every public entry point hands
' back a two-item collection holding the body or file name and then the error message, and every
' one except the notice/order data fetch records successful usage through
' UpdateReportAPIUsageSumCounter.
Imports System.Xml
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Support.UI
Imports OpenQA.Selenium.Support.Extensions
Imports System.IO.Compression

''' <summary>
''' The class has no fields. Its methods work only through their arguments, shared globals such as
''' g_driver and g_AppValidateDetJSONStr, and CommonFunctions helpers, so calls do not depend on
''' each other's state beyond what the browser is currently showing.
''' </summary>
Public Class GSTFunctions2
    ''' <summary>
    ''' Reads the filter type from p_ICol(2) and the from and to dates from p_ICol(3) and p_ICol(4),
    ''' and passes items 5 and 1 to the URL lookup. It returns True only when the response body
    ''' parses as JSON. p_OCol is always replaced with a new collection holding the body (empty on
    ''' failure) and then the error message.
    ''' </summary>
    Function FetchGSTNoticeOrderData(ByVal p_Cookiesdict As Object, ByVal p_ICol As Object, ByRef p_OCol As Object) As Boolean
        Dim lv_OCol As New Collection, lv_ICol As New Collection
        Dim lv_httpStatusCode As Integer
        Dim lv_errMsg As String = ""
        Dim lv_API_WebResp As String = ""
        Dim lv_IsValidResp As Boolean = False

        Call CommonFunctions.FlushCol(lv_OCol)
        Call CommonFunctions.FlushCol(lv_ICol)

        CreateLogFile("Calling GST Notice/Order API" & vbCrLf)

        ' Without cookies no request is attempted. The output is still the usual pair, here an
        ' empty body and the session message.
        If p_Cookiesdict Is Nothing OrElse p_Cookiesdict.Count = 0 Then
            lv_errMsg = "User not logged in or session timed out."
            lv_OCol.Add("")
            lv_OCol.Add(lv_errMsg)
            p_OCol = lv_OCol
            CreateLogFile("Missing session cookies. Please ensure the user is logged in." & vbCrLf)
            Return False
        End If

        Dim lv_Type As String = p_ICol(2)
        ' The backslash makes the slash literal. An unescaped '/' would take the current culture's
        ' date separator, so the API always gets a day-first string such as 05/03 followed by the
        ' four-digit year, whatever the machine's locale.
        Dim lv_FromDate As String = Format(CDate(p_ICol(3)), "dd\/MM\/yyyy")
        Dim lv_ToDate As String = Format(CDate(p_ICol(4)), "dd\/MM\/yyyy")

        ' The lookup receives the endpoint keys in this order, item 5 first and item 1 second.
        ' Swapping them would send a different pair to GetAutomationAPIURLFromGWS.
        lv_ICol.Add(p_ICol(5))
        lv_ICol.Add(p_ICol(1))

        Dim lv_API_URL As String = ""

        Call CommonFunctions.GetAutomationAPIURLFromGWS(lv_API_URL, g_AppValidateDetJSONStr, lv_ICol, lv_errMsg, "")

        ' If the lookup produced no URL, the loop is skipped and the output holds an empty body,
        ' whatever message the lookup left in lv_errMsg, and False.
        If Not BlankStr(lv_API_URL) Then
            Dim lv_uri As New Uri(lv_API_URL)
            Dim lv_cookies As New CookieContainer()

            ' Each cookie is stamped with the API host as its domain, so GetCookieHeader(lv_uri)
            ' below returns every entry of the dictionary.
            For Each key As Object In p_Cookiesdict.Keys
                lv_cookies.Add(New System.Net.Cookie(key.ToString, p_Cookiesdict.Item(key).ToString) With {
                    .Domain = lv_uri.Host
                })
            Next

            ' Doubled braces give literal braces in the interpolated string, so the body is a flat
            ' object with onLoad false and the type, from and to values inserted as quoted
            ' strings.
            Dim lv_postData As String = $"{{""onLoad"": false, ""type"": ""{lv_Type}"", ""from"": ""{lv_FromDate}"", ""to"": ""{lv_ToDate}""}}"
            Dim lv_byteArray As Byte() = Encoding.UTF8.GetBytes(lv_postData)
            Dim lv_retryCount As Integer = 0

            ' Allows up to three attempts. Only thrown exceptions lead to another attempt, because
            ' a non-OK status or an unparseable body leaves the loop at once through Exit While.
            While lv_retryCount < 3 AndAlso Not lv_IsValidResp
                lv_retryCount += 1
                Try
                    ' This assignment is process-wide, so every later request in the application
                    ' is limited to TLS 1.2 after this line runs.
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

                    ' A new request object is built on each attempt because an HttpWebRequest
                    ' cannot be sent a second time.
                    Dim lv_request As HttpWebRequest = CType(WebRequest.Create(lv_API_URL), HttpWebRequest)
                    With lv_request
                        .Method = "POST"
                        .ContentType = "application/json"
                        ' The length is the count of UTF-8 bytes rather than characters, and it
                        ' must match exactly what is written to the request stream below.
                        .ContentLength = lv_byteArray.Length
                        .Timeout = 15000
                        .UserAgent = "Mozilla/5.0"
                        .Referer = "https://services.gst.gov.in/services/auth/notices"
                        .Headers.Add("Origin", "https://services.gst.gov.in")
                        ' The cookies are sent as a hand-built Cookie header instead of assigning
                        ' lv_cookies to the request's CookieContainer.
                        .Headers("Cookie") = lv_cookies.GetCookieHeader(lv_uri)

                        Using lv_stream = .GetRequestStream()
                            lv_stream.Write(lv_byteArray, 0, lv_byteArray.Length)
                        End Using
                    End With

                    Using lv_response As HttpWebResponse = CType(lv_request.GetResponse(), HttpWebResponse)
                        ' HttpWebRequest normally raises WebException for error statuses, which
                        ' the WebException handler below retries. This Else branch handles other
                        ' non-OK statuses that come back as normal responses, and it ends the loop
                        ' without retrying.
                        If lv_response.StatusCode = HttpStatusCode.OK Then
                            Using lv_streamReader As New StreamReader(lv_response.GetResponseStream())
                                lv_API_WebResp = lv_streamReader.ReadToEnd()
                            End Using
                        Else
                            lv_errMsg = $"{CInt(lv_response.StatusCode)} - {lv_response.StatusCode.ToString()}"
                            CreateLogFile($"Non-200 HTTP Response: {lv_errMsg}" & vbCrLf)
                            Exit While
                        End If
                    End Using

                    Try
                        ' The parsed token is discarded. The call only proves the text is JSON,
                        ' and the caller receives the raw string.
                        JToken.Parse(lv_API_WebResp)
                        CreateLogFile("JSON validated successfully." & vbCrLf)
                        lv_IsValidResp = True
                    Catch ex As Exception
                        lv_errMsg = "Unexpected response format. Kindly try again after some time."
                        CreateLogFile($"Received invalid JSON: {ex.Message}" & vbCrLf)
                        ' An invalid body is cleared so that the caller never receives non-JSON
                        ' text, and the loop stops without another attempt.
                        lv_API_WebResp = ""
                        Exit While
                    End Try

                Catch exWeb As WebException
                    ' The status-code and message variables are passed to HandleWebException, and
                    ' the log line below reports them. After the third failure the last message is
                    ' the one that is returned.
                    Call HandleWebException(lv_httpStatusCode, exWeb, lv_errMsg)
                    CreateLogFile($"WebException Occurred (Attempt {lv_retryCount}) | Status Code: {lv_httpStatusCode} | Error: {lv_errMsg}" & vbCrLf)
                    ' Waits one second before the next attempt. After the final attempt the pause
                    ' still runs before the loop condition ends it.
                    Thread.Sleep(1000)
                Catch ex As Exception
                    lv_errMsg = ex.Message
                    CreateLogFile($"Exception Occurred (Attempt {lv_retryCount}): {lv_errMsg}" & vbCrLf)
                    Thread.Sleep(1000)
                End Try
            End While
        End If

        ' Item 1 is the body and item 2 is the error. A retried failure that finally succeeds may
        ' still carry the message from an earlier attempt.
        lv_OCol.Add(lv_API_WebResp)
        lv_OCol.Add(lv_errMsg)
        p_OCol = lv_OCol
        Return lv_IsValidResp
    End Function


    ''' <summary>
    ''' Expects p_ICol(1) to be the report id, (2) the date of issue, (3) the notice/order type and
    ''' (4) the reference id. It drives the browser already held in g_driver, and it returns True
    ''' only when the final error message is empty.
    ''' </summary>
    Public Function DownloadGSTNoticeOrderPDF(ByVal p_ICol As Object, ByRef p_OCol As Object) As Boolean
        Dim lv_NoticeOrderPDFName As String = ""
        Dim lv_errMsg As String = ""
        Dim lv_Col As New Collection
        Dim lv_UdtReportAPIUsage As UdtReportAPIUsage
        Dim lv_DtOfIssue As Date
        Dim lv_Type As String
        Dim lv_NoticeOrderId As String

        lv_DtOfIssue = p_ICol(2)
        lv_Type = p_ICol(3)
        lv_NoticeOrderId = p_ICol(4)


        Call CommonFunctions.FlushCol(lv_Col)

        CreateLogFile("Call function DownloadGSTNoticeOrdersPDF Error: " & vbCrLf)


        ' Run the full process: navigate and download
        Try
            ' Turning a navigation failure into an exception sends every failure through the
            ' single Catch block, which stores the message for the output.
            If Not NavigateToGSTNoticesOrdersPage(lv_errMsg) Then
                Throw New Exception(lv_errMsg)
            End If

            ' Usage is recorded only after a matching row was found and its download link was
            ' clicked.
            If FindAndDownloadNoticeOrder(lv_Type, lv_NoticeOrderId, lv_DtOfIssue, lv_NoticeOrderPDFName, lv_errMsg) Then
                lv_UdtReportAPIUsage.ReportID = p_ICol(1)
                lv_UdtReportAPIUsage.ReportSubType = ""
                lv_UdtReportAPIUsage.ReportFormat = "Direct"
                lv_UdtReportAPIUsage.APIStatus = "S"
                lv_UdtReportAPIUsage.ErrMsg = lv_errMsg
                CreateLogFile("Call function UpdateReportAPIUsageSumCounter : " & vbCrLf)
                Call CommonFunctions.UpdateReportAPIUsageSumCounter(lv_UdtReportAPIUsage)
                CreateLogFile("Call function UpdateReportAPIUsageSumCounter  process completedr: " & vbCrLf)
            Else
                ' If download fails, raise an exception to handle it
                Throw New Exception(lv_errMsg)
            End If

        Catch ex As Exception
            ' Any thrown message replaces lv_errMsg, so the result is False and the file name
            ' stays empty unless the download had already set it.
            lv_errMsg = ex.Message
            CreateLogFile("DownloadGSTNoticeOrdersPDF Error: " & lv_errMsg & vbCrLf)
        Finally
            ' Add the PDF name and error message to the output collection
            lv_Col.Add(lv_NoticeOrderPDFName) ' Successful or partial result
            ' Unlike the challan methods, this builds its own collection and assigns it to p_OCol,
            ' so the caller's collection does not need to exist beforehand.
            lv_Col.Add(lv_errMsg)            ' Error message, if any
            p_OCol = lv_Col                  ' Set output column
        End Try

        ' Succeeded only if the error message is empty
        If String.IsNullOrEmpty(lv_errMsg) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Each step waits up to 10 seconds for its element. WebDriverWait ignores element-not-found
    ''' errors while polling, so a missing menu item surfaces as a timeout exception, which becomes
    ''' the error message and a False result.
    ''' </summary>
    Private Function NavigateToGSTNoticesOrdersPage(ByRef p_ErrMsg As String) As Boolean
        p_ErrMsg = ""
        Try
            Dim lv_Wait As New WebDriverWait(g_driver, TimeSpan.FromSeconds(10))
            Dim lv_JSExecutor = CType(g_driver, IJavaScriptExecutor)

            CreateLogFile("Navigating to Services → User Services → View Notices..." & vbCrLf)

            ' Click on "Services" dropdown
            Dim lv_ServicesDropdown = lv_Wait.Until(
            Function(d) d.FindElement(By.XPath("//a[contains(text(),'Services')]")))
            ' The element is scrolled into view and clicked through JavaScript, so the click fires
            ' even if the menu item is covered or not yet visible to a native click.
            lv_JSExecutor.ExecuteScript("arguments[0].scrollIntoView(true);", lv_ServicesDropdown)
            lv_JSExecutor.ExecuteScript("arguments[0].click();", lv_ServicesDropdown)

            ' Click on "User Services"
            Dim lv_UserServicesLink = lv_Wait.Until(
            Function(d) d.FindElement(By.XPath("//*[contains(text(),'User Services')]")))
            lv_JSExecutor.ExecuteScript("arguments[0].scrollIntoView(true);", lv_UserServicesLink)
            lv_JSExecutor.ExecuteScript("arguments[0].click();", lv_UserServicesLink)

            ' Click on "View Notices"
            Dim lv_ViewNoticesLink = lv_Wait.Until(
            Function(d) d.FindElement(By.XPath("//a[contains(text(),'View Notices')]")))
            lv_JSExecutor.ExecuteScript("arguments[0].scrollIntoView(true);", lv_ViewNoticesLink)
            lv_JSExecutor.ExecuteScript("arguments[0].click();", lv_ViewNoticesLink)

            ' Returns right after the last click without waiting for the notices table.
            ' FindAndDownloadNoticeOrder's row retries absorb the page load.
            Return True
        Catch ex As Exception
            p_ErrMsg = ex.Message
            CreateLogFile("Navigation Error: " & ex.Message & vbCrLf)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Walks the notices table page by page. A row matches when cell 0 equals p_NoticeOrderId
    ''' (ignoring case) and cell 4, parsed as dd/MM/yyyy, equals p_DtOfIssue. The parsed date has no
    ''' time part, so p_DtOfIssue must be at midnight to ever match. On success it returns True with
    ''' p_FilePath set. On failure it returns False with p_ErrMsg set.
    ''' </summary>
    Private Function FindAndDownloadNoticeOrder(ByVal p_NoticeOrderType As String, ByVal p_NoticeOrderId As String, ByVal p_DtOfIssue As Date, ByRef p_FilePath As String, ByRef p_ErrMsg As String) As Boolean
        Dim lv_Wait As New WebDriverWait(g_driver, TimeSpan.FromSeconds(10))
        Dim lv_JSExecutor As IJavaScriptExecutor = CType(g_driver, IJavaScriptExecutor)

        Dim lv_CurrentPage As Integer = 1
        ' Links are scanned in the outer loop and action names in the inner one. So the first link
        ' in the row whose click attribute contains either name is clicked, and this array's order
        ' only decides which name is tested first on a single link.
        Dim lv_TargetActions As String() = {"getGSTR3A", "dwnldSuppDoc"} ' Ordered by priority

        Try
            While True
                ' Wait for table rows to appear
                Dim lv_Rows As ReadOnlyCollection(Of IWebElement) = Nothing

                ' Makes up to three reads of the table rows, with a one-second pause after each
                ' empty read, so an empty page costs about three seconds before the search gives
                ' up.
                For lv_RetryCount As Integer = 1 To 3
                    lv_Rows = g_driver.FindElements(By.CssSelector("tbody tr"))
                    If lv_Rows.Count > 0 Then Exit For
                    Thread.Sleep(1000)
                Next

                ' A page with no rows ends the search and falls through to the "File Not found"
                ' message.
                If lv_Rows Is Nothing OrElse lv_Rows.Count = 0 Then
                    CreateLogFile("No records found " & lv_CurrentPage & vbCrLf)
                    Exit While
                End If

                ' Match the exact row
                For Each row As IWebElement In lv_Rows
                    Try
                        Dim lv_Cells = row.FindElements(By.TagName("td"))
                        ' Rows with fewer than five cells, such as placeholder or message rows,
                        ' are skipped.
                        If lv_Cells.Count >= 5 Then
                            Dim actualReferenceId = lv_Cells(0).Text.Trim()
                            Dim dateOfIssueText = lv_Cells(4).Text.Trim()
                            Dim dateOfIssue As Date
                            ' A row whose issue date does not parse exactly as dd/MM/yyyy is
                            ' skipped rather than failing the search.
                            If Date.TryParseExact(dateOfIssueText, "dd/MM/yyyy", CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dateOfIssue) Then
                                ' Check if both Reference ID and Date of Issue match
                                If actualReferenceId.Equals(p_NoticeOrderId, StringComparison.OrdinalIgnoreCase) AndAlso
                               dateOfIssue = p_DtOfIssue Then
                                    CreateLogFile("Notice/Order match found on page number " & lv_CurrentPage & vbCrLf)

                                    Dim lv_ActionLinks = row.FindElements(By.TagName("a"))
                                    For Each lv_Link In lv_ActionLinks
                                        Dim lv_ClickAction = lv_Link.GetAttribute("data-ng-click")
                                        If Not String.IsNullOrEmpty(lv_ClickAction) Then
                                            ' Loop through actions in priority order
                                            For Each action As String In lv_TargetActions
                                                ' The link is scrolled into view first because the
                                                ' native Click below needs it visible. The wait
                                                ' lambda ignores its driver argument and polls this
                                                ' link until it is both enabled and displayed.
                                                If lv_ClickAction.Contains(action) Then
                                                    lv_JSExecutor.ExecuteScript("arguments[0].scrollIntoView(true);", lv_Link)
                                                    lv_Wait.Until(Function(d) lv_Link.Enabled AndAlso lv_Link.Displayed)
                                                    lv_Link.Click()
                                                    ' The path is taken after a fixed three-second
                                                    ' pause, so the result depends on the download
                                                    ' finishing within that time.
                                                    Thread.Sleep(3000)
                                                    p_FilePath = GetLatestDownloadedFilePath()
                                                    CreateLogFile("File Downloaded: " & p_FilePath & vbCrLf)
                                                    Return True
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure inside one row is recorded and the scan moves to the next row.
                        ' If no row matches, this message is later replaced by the "File Not
                        ' found" text.
                        p_ErrMsg = ex.Message
                        CreateLogFile("Row processing error: " & ex.Message & vbCrLf)
                    End Try
                Next

                ' Move to next page if no match found
                Try
                    ' The next-page link is found by its class and ng-switch attribute. Its parent
                    ' li carrying a "disabled" class marks the last page. If no such link exists,
                    ' NoSuchElementException ends the search, while other exceptions go to the
                    ' outer Catch.
                    Dim lv_NextPageButton = g_driver.FindElement(By.XPath("//a[@class='page-link' and @ng-switch-when='next']"))
                    Dim lv_ParentLi = lv_NextPageButton.FindElement(By.XPath("./parent::li"))
                    If lv_ParentLi.GetAttribute("class").ToLower().Contains("disabled") Then
                        Exit While
                    End If
                    lv_JSExecutor.ExecuteScript("arguments[0].scrollIntoView(true);", lv_NextPageButton)
                    lv_JSExecutor.ExecuteScript("arguments[0].click();", lv_NextPageButton)
                    ' The page counter is used only in log messages.
                    lv_CurrentPage += 1
                    ' A fixed two-second pause lets the next page render before the row reads at
                    ' the top of the loop.
                    Thread.Sleep(2000)
                Catch ex As NoSuchElementException
                    CreateLogFile("No more pages." & vbCrLf)
                    Exit While
                End Try
            End While

            ' If no match
            p_ErrMsg = "File Not found: " & Trim(p_NoticeOrderType) & " ID " & p_NoticeOrderId & ", Date " & p_DtOfIssue.ToString("dd/MM/yyyy")
            ' Reached after the last page with no match. For example, type " Notice " and id ABC
            ' give "File Not found: Notice ID ABC, Date " followed by the issue date.
            CreateLogFile(p_ErrMsg & vbCrLf)

        Catch ex As Exception
            ' Failures outside the per-row handler, such as a next-page click that throws, end the
            ' search with the exception's message.
            p_ErrMsg = ex.Message
            CreateLogFile("Fatal error occurred during " & p_NoticeOrderType & " search or download: " & ex.Message & vbCrLf)
            CreateLogFile("Result: File not downloaded due to the above error." & vbCrLf)
        End Try

        ' Every path that does not click a download link ends here with False.
        Return False
    End Function

    ''' <summary>
    ''' Sends p_ICol(2) and then p_ICol(1) to the URL lookup. p_OCol must already be a collection,
    ''' because the body and error are appended to it rather than assigned. The return value comes
    ''' from the function name and is True only when the fetch succeeds.
    ''' </summary>
    Function GetBankList4Challan(ByVal p_Cookiesdict As Object, ByVal p_ICol As Object, ByRef p_OCol As Object) As Boolean

        Dim lv_cookies As New CookieContainer()
        Dim lv_API_URL As String = ""
        Dim lv_URL As Uri
        Dim lv_API_WebResp As String = ""
        Dim lv_errMsg As String = ""
        Dim lv_UdtReportAPIUsage As New UdtReportAPIUsage
        Dim lv_ICol As Collection

        GetBankList4Challan = False

        Call CommonFunctions.FlushCol(lv_ICol)

        lv_ICol.Add(p_ICol(2))
        lv_ICol.Add(p_ICol(1))

        Call CommonFunctions.GetAutomationAPIURLFromGWS(lv_API_URL, g_AppValidateDetJSONStr, lv_ICol, lv_errMsg, "")

        CreateLogFile("API Challan bank list URL is called from GWS" & vbCrLf)

        ' An empty URL skips the request, so the output carries an empty body and whatever message
        ' the lookup left.
        If lv_API_URL <> "" Then

            CreateLogFile("Got Challan bank list URL from GWS" & vbCrLf)
            lv_URL = New Uri(lv_API_URL)

            ' A Nothing dictionary skips this loop, and the request goes out with an empty Cookie
            ' header.
            If p_Cookiesdict IsNot Nothing Then
                Dim lv_CookieKeys As Object = p_Cookiesdict.Keys
                For Each key As Object In lv_CookieKeys
                    lv_cookies.Add(New System.Net.Cookie(key.ToString, p_Cookiesdict.Item(key).ToString) With {.Domain = lv_URL.Host})
                Next
            End If

            CreateLogFile("Calling Challan bank list API" & vbCrLf)
            ' Usage is recorded under report id 5008 only when the fetch returned HTTP 200.
            If FetchBankList(lv_cookies, lv_API_URL, lv_API_WebResp, lv_errMsg) Then
                GetBankList4Challan = True
                lv_UdtReportAPIUsage.ReportID = 5008
                lv_UdtReportAPIUsage.ReportSubType = ""
                lv_UdtReportAPIUsage.ReportFormat = "Direct"
                lv_UdtReportAPIUsage.APIStatus = "S"
                lv_UdtReportAPIUsage.ErrMsg = lv_errMsg

                Call CommonFunctions.UpdateReportAPIUsageSumCounter(lv_UdtReportAPIUsage)
            End If
            CreateLogFile("Called Challan bank list API" & vbCrLf)

        End If

        ' Because items are appended, a caller that passes a non-empty collection finds these two
        ' after its existing items.
        p_OCol.Add(lv_API_WebResp)
        p_OCol.Add(lv_errMsg)

    End Function
    ''' <summary>
    ''' Makes one GET with no retry. It returns True only on status 200, in which case the body goes
    ''' to p_RespJsonstr. Failures leave p_RespJsonstr unchanged and put a message in p_ErrMsg.
    ''' </summary>
    Private Function FetchBankList(ByVal p_cookies As CookieContainer, ByVal p_url As String, ByRef p_RespJsonstr As String, ByRef p_ErrMsg As String) As Boolean

        Dim lv_request As HttpWebRequest
        Dim lv_response As HttpWebResponse = Nothing

        Dim lv_dataStream As Stream
        Dim lv_reader As StreamReader
        Dim lv_httpStatusCode As Integer

        FetchBankList = False

        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            lv_request = DirectCast(WebRequest.Create(p_url), HttpWebRequest)
            lv_request.ContentLength = 0
            lv_request.Method = "GET"
            lv_request.ContentType = "application/json"
            lv_request.Timeout = 15000
            lv_request.UserAgent = "Mozilla/5.0"

            lv_request.Referer = "https://services.gst.gov.in"
            ' The cookie header is built for the same URL as the request, matching the host-scoped
            ' cookies the caller added.
            lv_request.Headers("Cookie") = p_cookies.GetCookieHeader(New Uri(p_url))

            lv_response = DirectCast(lv_request.GetResponse(), HttpWebResponse)
            If lv_response.StatusCode = HttpStatusCode.OK Then
                lv_dataStream = lv_response.GetResponseStream()
                lv_reader = New StreamReader(lv_dataStream)
                p_RespJsonstr = lv_reader.ReadToEnd()

                FetchBankList = True
                ' The reader and stream are closed only on the 200 path. The response itself is
                ' closed in Finally on every path.
                lv_reader.Close()
                lv_reader.Dispose()
                lv_dataStream.Close()
                lv_dataStream.Dispose()
            End If

        Catch ex As WebException
            ' HandleWebException receives the local status variable and p_ErrMsg, so the caller
            ' sees whatever message it produces.
            Call CommonFunctions.HandleWebException(lv_httpStatusCode, ex, p_ErrMsg)

        Catch ex As Exception
            p_ErrMsg = ex.Message

        Finally
            If lv_response IsNot Nothing Then lv_response.Close()
            lv_response = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps as GetBankList4Challan, including the input order and appending to an
    ''' existing p_OCol, but records usage under report id 5009 and calls FetchRemitBankList.
    ''' </summary>
    Function GetRemitBankList4Challan(ByVal p_Cookiesdict As Object, ByVal p_ICol As Object, ByRef p_OCol As Object) As Boolean

        Dim lv_cookies As New CookieContainer()
        Dim lv_API_URL As String = ""
        Dim lv_URL As Uri
        Dim lv_API_WebResp As String = ""
        Dim lv_errMsg As String = ""
        Dim lv_UdtReportAPIUsage As New UdtReportAPIUsage
        Dim lv_ICol As Collection

        GetRemitBankList4Challan = False

        Call CommonFunctions.FlushCol(lv_ICol)

        lv_ICol.Add(p_ICol(2))
        lv_ICol.Add(p_ICol(1))

        Call CommonFunctions.GetAutomationAPIURLFromGWS(lv_API_URL, g_AppValidateDetJSONStr, lv_ICol, lv_errMsg, "")

        CreateLogFile("API Challan Remit bank list URL is called from GWS" & vbCrLf)

        If lv_API_URL <> "" Then

            CreateLogFile("Got Challan Remit bank list URL from GWS" & vbCrLf)
            lv_URL = New Uri(lv_API_URL)

            ' A Nothing dictionary skips this loop, and the request goes out with an empty Cookie
            ' header.
            If p_Cookiesdict IsNot Nothing Then
                Dim lv_CookieKeys As Object = p_Cookiesdict.Keys
                For Each key As Object In lv_CookieKeys
                    lv_cookies.Add(New System.Net.Cookie(key.ToString, p_Cookiesdict.Item(key).ToString) With {.Domain = lv_URL.Host})
                Next
            End If

            CreateLogFile("Calling Challan Remit bank list API" & vbCrLf)
            If FetchRemitBankList(lv_cookies, lv_API_URL, lv_API_WebResp, lv_errMsg) Then
                GetRemitBankList4Challan = True
                lv_UdtReportAPIUsage.ReportID = 5009
                lv_UdtReportAPIUsage.ReportSubType = ""
                lv_UdtReportAPIUsage.ReportFormat = "Direct"
                lv_UdtReportAPIUsage.APIStatus = "S"
                lv_UdtReportAPIUsage.ErrMsg = lv_errMsg

                Call CommonFunctions.UpdateReportAPIUsageSumCounter(lv_UdtReportAPIUsage)
            End If
            CreateLogFile("Called Challan Remit bank list API" & vbCrLf)

        End If

        p_OCol.Add(lv_API_WebResp)
        p_OCol.Add(lv_errMsg)

    End Function
    ''' <summary>
    ''' Same single-GET logic as FetchBankList: True only on status 200, no retry, and errors
    ''' reported through p_ErrMsg.
    ''' </summary>
    Private Function FetchRemitBankList(ByVal p_cookies As CookieContainer, ByVal p_url As String, ByRef p_RespJsonstr As String, ByRef p_ErrMsg As String) As Boolean

        Dim lv_request As HttpWebRequest
        Dim lv_response As HttpWebResponse = Nothing

        Dim lv_dataStream As Stream
        Dim lv_reader As StreamReader
        Dim lv_httpStatusCode As Integer

        FetchRemitBankList = False

        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            lv_request = DirectCast(WebRequest.Create(p_url), HttpWebRequest)
            lv_request.ContentLength = 0
            lv_request.Method = "GET"
            lv_request.ContentType = "application/json"
            lv_request.Timeout = 15000
            lv_request.UserAgent = "Mozilla/5.0"

            lv_request.Referer = "https://services.gst.gov.in"
            lv_request.Headers("Cookie") = p_cookies.GetCookieHeader(New Uri(p_url))

            lv_response = DirectCast(lv_request.GetResponse(), HttpWebResponse)
            If lv_response.StatusCode = HttpStatusCode.OK Then
                lv_dataStream = lv_response.GetResponseStream()
                lv_reader = New StreamReader(lv_dataStream)
                p_RespJsonstr = lv_reader.ReadToEnd()

                FetchRemitBankList = True
                lv_reader.Close()
                lv_reader.Dispose()
                lv_dataStream.Close()
                lv_dataStream.Dispose()
            End If

        Catch ex As WebException
            Call CommonFunctions.HandleWebException(lv_httpStatusCode, ex, p_ErrMsg)

        Catch ex As Exception
            p_ErrMsg = ex.Message

        Finally
            If lv_response IsNot Nothing Then lv_response.Close()
            lv_response = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds lv_ICol from p_ICol(2), (1) and (3) in that order. The same lv_ICol is passed on, so
    ''' its item 3, which is p_ICol(3), is used both as the third lookup key and as the JSON body of
    ''' the POST. p_OCol must already exist because results are appended.
    ''' </summary>
    Function CreateChallan(ByVal p_Cookiesdict As Object, ByVal p_ICol As Object, ByRef p_OCol As Object) As Boolean

        Dim lv_cookies As New CookieContainer()
        Dim lv_API_URL As String = ""
        Dim lv_URL As Uri
        Dim lv_API_WebResp As String = ""
        Dim lv_errMsg As String = ""
        Dim lv_UdtReportAPIUsage As New UdtReportAPIUsage
        Dim lv_ICol As Collection

        CreateChallan = False

        Call CommonFunctions.FlushCol(lv_ICol)

        lv_ICol.Add(p_ICol(2))
        lv_ICol.Add(p_ICol(1))
        lv_ICol.Add(p_ICol(3))

        Call CommonFunctions.GetAutomationAPIURLFromGWS(lv_API_URL, g_AppValidateDetJSONStr, lv_ICol, lv_errMsg, "")

        CreateLogFile("API Create Challan URL from GWS is called" & vbCrLf)

        If lv_API_URL <> "" Then

            CreateLogFile("Got Create Challan URL from GWS" & vbCrLf)
            lv_URL = New Uri(lv_API_URL)

            ' A Nothing dictionary skips this loop, and the request goes out with an empty Cookie
            ' header.
            If p_Cookiesdict IsNot Nothing Then
                Dim lv_CookieKeys As Object = p_Cookiesdict.Keys
                For Each key As Object In lv_CookieKeys
                    lv_cookies.Add(New System.Net.Cookie(key.ToString, p_Cookiesdict.Item(key).ToString) With {.Domain = lv_URL.Host})
                Next
            End If

            CreateLogFile("Calling Create Challan API" & vbCrLf)
            ' lv_ICol is passed here rather than p_ICol, so the body depends on the order of the
            ' items added above.
            If CreateChallanOnGstPortal(lv_cookies, lv_API_URL, lv_ICol, lv_API_WebResp, lv_errMsg) Then
                CreateChallan = True
                ' Usage is recorded under report id 5010 only when the POST returned HTTP 200.
                lv_UdtReportAPIUsage.ReportID = 5010
                lv_UdtReportAPIUsage.ReportSubType = ""
                lv_UdtReportAPIUsage.ReportFormat = "Direct"
                lv_UdtReportAPIUsage.APIStatus = "S"
                lv_UdtReportAPIUsage.ErrMsg = lv_errMsg

                Call CommonFunctions.UpdateReportAPIUsageSumCounter(lv_UdtReportAPIUsage)
            End If
            CreateLogFile("Called Create Challan API" & vbCrLf)

        End If

        p_OCol.Add(lv_API_WebResp)
        p_OCol.Add(lv_errMsg)

    End Function


    ''' <summary>
    ''' Sends one POST whose body is p_ICol(3). There is no retry. It returns True only on status
    ''' 200 and stores the body in p_RespJsonstr.
    ''' </summary>
    Private Function CreateChallanOnGstPortal(ByVal p_cookies As CookieContainer, ByVal p_url As String, p_ICol As Object, ByRef p_RespJsonstr As String, ByRef p_ErrMsg As String) As Boolean

        Dim lv_request As HttpWebRequest
        Dim lv_response As HttpWebResponse = Nothing

        Dim lv_dataStream As Stream
        Dim lv_reader As StreamReader
        Dim lv_httpStatusCode As Integer

        Dim lv_PostByteData As Byte()

        CreateChallanOnGstPortal = False

        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' p_ICol(3) is converted to String through late binding before encoding, and
            ' ContentLength is set from the resulting byte count.
            lv_PostByteData = System.Text.Encoding.UTF8.GetBytes(p_ICol(3))
            lv_request = DirectCast(WebRequest.Create(p_url), HttpWebRequest)
            lv_request.ContentLength = lv_PostByteData.Length
            lv_request.Method = "POST"
            lv_request.ContentType = "application/json"
            lv_request.Timeout = 15000
            lv_request.UserAgent = "Mozilla/5.0"

            lv_request.Referer = "https://services.gst.gov.in"
            lv_request.Headers("Cookie") = p_cookies.GetCookieHeader(New Uri(p_url))

            ' The whole body is written and the request stream is closed before GetResponse, which
            ' must happen for the length declared above to be met.
            lv_dataStream = lv_request.GetRequestStream()
            lv_dataStream.Write(lv_PostByteData, 0, lv_PostByteData.Length)
            lv_dataStream.Close()

            lv_response = DirectCast(lv_request.GetResponse(), HttpWebResponse)
            If lv_response.StatusCode = HttpStatusCode.OK Then
                lv_dataStream = lv_response.GetResponseStream()
                lv_reader = New StreamReader(lv_dataStream)
                p_RespJsonstr = lv_reader.ReadToEnd()

                CreateChallanOnGstPortal = True
                lv_reader.Close()
                lv_reader.Dispose()
                lv_dataStream.Close()
                lv_dataStream.Dispose()
            End If

        Catch ex As WebException
            Call CommonFunctions.HandleWebException(lv_httpStatusCode, ex, p_ErrMsg)

        Catch ex As Exception
            p_ErrMsg = ex.Message

        Finally
            ' The response is closed whether the call succeeded, got a non-OK status or threw.
            If lv_response IsNot Nothing Then lv_response.Close()
            lv_response = Nothing

        End Try

    End Function


    ''' <summary>
    ''' Expects p_ICol(1) to be the report id and p_ICol(2) the CPIN. p_OCol must already be a
    ''' collection, because the file name and error are appended to it. It returns True only when
    ''' the error message is empty, so a False result from FindAndDownloadChlnPDF, which sets a
    ''' message, also makes this return False.
    ''' </summary>
    Public Function DownloadChlnPDF(ByVal p_ICol As Object, ByRef p_OCol As Object) As Boolean
        Dim lv_ChlnPDFName As String = ""
        Dim lv_errMsg As String = ""
        Dim lv_UdtReportAPIUsage As UdtReportAPIUsage
        Dim lv_CpinNo As String = p_ICol(2)

        CreateLogFile("Calling function DownloadChlnPDF: " & vbCrLf)

        Try
            ' Navigate to the Challan History page
            If Not NavigateToChlnHistoryPage(lv_errMsg) Then
                ' A failed navigation becomes an exception so that the Catch block below records
                ' its message.
                Throw New Exception(lv_errMsg)
            End If
            CreateLogFile("Navigated to the Challan History Page: " & vbCrLf)

            ' Find and download the PDF (if available)
            If FindAndDownloadChlnPDF(lv_CpinNo, lv_ChlnPDFName, lv_errMsg) Then

                ' Usage is recorded only after the download link was clicked and a file path was
                ' obtained.
                lv_UdtReportAPIUsage.ReportID = p_ICol(1)
                lv_UdtReportAPIUsage.ReportSubType = ""
                lv_UdtReportAPIUsage.ReportFormat = "Direct"
                lv_UdtReportAPIUsage.APIStatus = "S"
                lv_UdtReportAPIUsage.ErrMsg = lv_errMsg

                CreateLogFile("Calling function UpdateReportAPIUsageSumCounter : " & vbCrLf)
                Call CommonFunctions.UpdateReportAPIUsageSumCounter(lv_UdtReportAPIUsage)
                CreateLogFile("Called function UpdateReportAPIUsageSumCounter  process completedr: " & vbCrLf)

            End If

        Catch ex As Exception
            ' The exception's message replaces lv_errMsg and makes the return value False.
            lv_errMsg = ex.Message
            CreateLogFile("Download Challan PDF Error: " & lv_errMsg & vbCrLf)
        Finally
            ' Add the PDF name and error message to the output collection
            p_OCol.Add(lv_ChlnPDFName) ' Successful or partial result
            p_OCol.Add(lv_errMsg)      ' Error message, if any
        End Try

        ' Succeeded only if the error message is empty
        Return String.IsNullOrEmpty(lv_errMsg)
    End Function
    ''' <summary>
    ''' Unlike the notices navigation, each element here is looked up once with no wait, so a menu
    ''' that has not rendered yet throws at once. Payments is reached by hovering rather than
    ''' clicking, so that Challan History becomes visible for a native click.
    ''' </summary>
    Private Function NavigateToChlnHistoryPage(ByRef p_ErrMsg As String) As Boolean
        p_ErrMsg = ""

        Try
            Dim lv_Wait As New WebDriverWait(g_driver, TimeSpan.FromSeconds(10))
            Dim lv_JSExecutor As IJavaScriptExecutor = CType(g_driver, IJavaScriptExecutor)

            CreateLogFile("Navigating to Services → Payments → Create Challan..." & vbCrLf)

            ' Find and click the Services dropdown
            Dim lv_ServicesDropdown As IWebElement = g_driver.FindElement(By.XPath("//a[contains(@class, 'dropdown-toggle') and contains(text(), 'Services')]"))
            ' A native click requires the Services toggle to be visible and not covered.
            lv_ServicesDropdown.Click()
            CreateLogFile("Navigating to Services Link" & vbCrLf)
            ' Find the Payments link and move to it
            Dim lv_PaymentsLink As IWebElement = g_driver.FindElement(By.LinkText("Payments"))
            ' Moving the pointer over Payments opens its submenu. Without this, the Challan
            ' History link is usually not visible and its Click throws.
            Dim lv_Actions As New Actions(g_driver)
            lv_Actions.MoveToElement(lv_PaymentsLink).Perform()
            CreateLogFile("Navigating to Payments Link" & vbCrLf)
            ' Click the Challan History link
            g_driver.FindElement(By.LinkText("Challan History")).Click()
            ' The fixed 1.3-second pause gives the history page time to load before
            ' FindAndDownloadChlnPDF looks for the CPIN box.
            CreateLogFile("Navigating to Challan History Link" & vbCrLf)
            Thread.Sleep(1300)

            Return True
        Catch ex As Exception
            p_ErrMsg = ex.Message
            CreateLogFile("Navigation Error: " & ex.Message & vbCrLf)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Searches the challan history for p_Cpin, opens the result link, scrolls down and clicks
    ''' Download, then takes the newest downloaded file path. Any failed step throws, and the
    ''' exception becomes p_ErrMsg with a False result.
    ''' </summary>
    Private Function FindAndDownloadChlnPDF(ByVal p_Cpin As String, ByRef p_FilePath As String, ByRef p_ErrMsg As String) As Boolean
        Try
            Dim lv_Wait As New WebDriverWait(g_driver, TimeSpan.FromSeconds(10))
            Dim lv_JSExecutor As IJavaScriptExecutor = CType(g_driver, IJavaScriptExecutor)

            ' Enter the CPIN in the cpin textbox
            Dim lv_Textbox As IWebElement = lv_Wait.Until(Function(d) d.FindElement(By.Id("cpin")))
            ' SendKeys adds to whatever is already in the box. Pressing Enter submits the search.
            lv_Textbox.SendKeys(p_Cpin)
            lv_Textbox.SendKeys(Keys.Enter)
            CreateLogFile("Clicked on Cpin TextBox" & vbCrLf)
            Thread.Sleep(1300)

            ' Clear the cpin textbox and open the CPIN link
            g_driver.FindElement(By.Id("cpin")).Clear()
            ' By.LinkText matches the full visible text, so only a result link reading exactly the
            ' CPIN is clicked. The box was cleared just above so that a later search starts from
            ' empty.
            lv_Wait.Until(Function(d) d.FindElement(By.LinkText(p_Cpin))).Click()
            Thread.Sleep(2400)
            CreateLogFile("Clicked on CPin Value" & vbCrLf)

            ' Click the "Download" button
            lv_JSExecutor.ExecuteScript("window.scrollTo(0, document.body.scrollHeight);")
            ' The page was scrolled to the bottom first so that the Download button can take a
            ' native click.
            lv_Wait.Until(Function(d) d.FindElement(By.XPath("//button[contains(text(),'Download')]"))).Click()
            Thread.Sleep(2400)

            ' Get the latest downloaded file path
            p_FilePath = GetLatestDownloadedFilePath()
            ' The path is read after a fixed 2.4-second pause, so the result depends on the
            ' download finishing in that time.
            CreateLogFile("File Downloaded: " & p_FilePath & vbCrLf)

            Return True
        Catch ex As Exception
            ' Nothing is logged here. The message goes back to DownloadChlnPDF, which puts it in
            ' its output.
            p_ErrMsg = ex.Message
            Return False
        End Try
    End Function

End Class
