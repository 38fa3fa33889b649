Public Module CommonFunctions
    ''' <summary>Hands back a new, empty collection in p_Col.</summary>
    Public Sub FlushCol(ByRef p_Col As Collection)
        p_Col = New Collection
    End Sub

    ''' <summary>
    ''' The URL of the automation API that p_ICol names (item 1: the API's name, item 2: its report
    ''' ID), from the AutomationAPIs of the app-validation details JSON. p_URL stays empty, with a
    ''' message, when the details hold no such API.
    ''' </summary>
    Public Sub GetAutomationAPIURLFromGWS(ByRef p_URL As String, p_AppValidateDetJSONStr As String, p_ICol As Collection, ByRef p_ErrMsg As String, p_ReportSubType As String)
        p_URL = ""
        Try
            For Each api As JObject In JObject.Parse(p_AppValidateDetJSONStr)("AutomationAPIs")
                If CStr(api("APIName")) = CStr(p_ICol(1)) AndAlso CStr(api("ReportID")) = CStr(p_ICol(2)) AndAlso CStr(If(api("ReportSubType"), "")) = p_ReportSubType Then
                    p_URL = CStr(api("URL"))
                    Exit Sub
                End If
            Next
            p_ErrMsg = "Automation API " & p_ICol(1) & " (report " & p_ICol(2) & ") not found in the app validation details."
        Catch ex As Exception
            p_ErrMsg = "App validation details not readable: " & ex.Message
        End Try
        CreateLogFile(p_ErrMsg & vbCrLf)
    End Sub

    ''' <summary>
    ''' Records one use of a report's API in the log, and adds it to that report's running count in
    ''' ReportAPIUsage.txt beside the log (a line "ReportID|ReportSubType|ReportFormat|APIStatus|count").
    ''' </summary>
    Public Sub UpdateReportAPIUsageSumCounter(p_Usage As UdtReportAPIUsage)
        Dim file As String = Path.Combine(LogFolder(), "ReportAPIUsage.txt")
        Dim key As String = p_Usage.ReportID & "|" & p_Usage.ReportSubType & "|" & p_Usage.ReportFormat & "|" & p_Usage.APIStatus & "|"
        Dim lines As New List(Of String)
        If IO.File.Exists(file) Then lines.AddRange(IO.File.ReadAllLines(file))

        Dim i As Integer = lines.FindIndex(Function(l) l.StartsWith(key))
        If i < 0 Then
            lines.Add(key & "1")
        Else
            lines(i) = key & (CLng(lines(i).Substring(key.Length)) + 1)
        End If
        IO.File.WriteAllLines(file, lines)
        CreateLogFile("Report API usage: " & key & p_Usage.ErrMsg & vbCrLf)
    End Sub

    ''' <summary>
    ''' The HTTP status of the exception's response and the portal's message: the "message" of a JSON
    ''' body, else the body, else the exception's own message.
    ''' </summary>
    Public Sub HandleWebException(ByRef p_StatusCode As Integer, p_Ex As WebException, ByRef p_ErrMsg As String)
        p_ErrMsg = p_Ex.Message
        Dim response = TryCast(p_Ex.Response, HttpWebResponse)
        If response Is Nothing Then Exit Sub

        p_StatusCode = CInt(response.StatusCode)
        Dim body As String = New StreamReader(response.GetResponseStream()).ReadToEnd()
        If Not BlankStr(body) Then p_ErrMsg = body
        Try
            Dim message = JObject.Parse(body)("message")
            If message IsNot Nothing Then p_ErrMsg = CStr(message)
        Catch ex As Newtonsoft.Json.JsonException
        End Try
    End Sub
End Module
