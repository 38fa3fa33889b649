' Stand-in for the GST portal, which can't be had here: a small server on 127.0.0.1 (the setting
' PortalUrl in App.config) with the JSON API that GSTFunctions2 calls and the pages that its browser
' functions walk, from the data files in data/. /login is the sign-in page: it sets the session
' cookie that the JSON API asks for, and opens the signed-in page.
' Start: mono stubs/gst-portal/bin/Debug/net48/GstPortal.exe
Module Portal
    ''' <summary>
    ''' Tokens are only ever added to this set and kept in memory, so in this stub a session never
    ''' expires until the program stops, unlike the real GST portal, which signs users out after a
    ''' period without activity.
    ''' </summary>
    Private ReadOnly Sessions As New HashSet(Of String)
    Private ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Private Challans As JArray
    Private LastCpin As Long = 26120700000000
    Private Const PageSize As Integer = 10

    Sub Main()
        Challans = JArray.Parse(File.ReadAllText(Path.Combine(DataFolder, "challans.json")))
        Dim listener As New HttpListener
        listener.Prefixes.Add(Configuration.ConfigurationManager.AppSettings("PortalUrl"))
        listener.Start()
        Console.WriteLine("GST portal stand-in on " & Configuration.ConfigurationManager.AppSettings("PortalUrl"))
        While True
            Dim ctx = listener.GetContext()
            Try
                Answer(ctx)
            Catch ex As Exception
                Send(ctx, 500, "text/plain", ex.Message)
            End Try
        End While
    End Sub

    Private Sub Send(ctx As HttpListenerContext, status As Integer, type As String, body As String)
        Send(ctx, status, type, Encoding.UTF8.GetBytes(body))
    End Sub

    Private Sub Send(ctx As HttpListenerContext, status As Integer, type As String, body As Byte())
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = type
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.Close()
    End Sub

    Private Sub SendPdf(ctx As HttpListenerContext, name As String, title As String)
        ctx.Response.Headers("Content-Disposition") = "attachment; filename=""" & name & ".pdf"""
        ' In this stub the body is only a PDF header, one comment line and the end marker, with no
        ' pages, whereas the real GST portal serves the actual notice or challan document.
        Send(ctx, 200, "application/pdf", "%PDF-1.4" & vbLf & "% " & title & vbLf & "%%EOF" & vbLf)
    End Sub

    Private Function Page(title As String, body As String) As String
        Return "<!DOCTYPE html><html><head><title>" & title & "</title><style>.hover ul{display:none}.hover:hover ul{display:block}</style></head><body>" &
            "<ul class=""nav""><li class=""dropdown""><a class=""dropdown-toggle"" href=""#"" onclick=""document.getElementById('services').style.display='block';return false;"">Services</a>" &
            "<ul id=""services"" style=""display:none"">" &
            "<li><a href=""#"" onclick=""document.getElementById('user').style.display='block';return false;"">User Services</a><ul id=""user"" style=""display:none""><li><a href=""/notices"">View Notices</a></li></ul></li>" &
            "<li class=""hover""><a href=""#"">Payments</a><ul><li><a href=""/challans"">Challan History</a></li></ul></li>" &
            "</ul></li></ul>" & body & "</body></html>"
    End Function

    Private Function Notices() As JArray
        Return JArray.Parse(File.ReadAllText(Path.Combine(DataFolder, "notices.json")))
    End Function

    Private Function IssuedOn(notice As JToken) As Date
        Return Date.ParseExact(CStr(notice("dateOfIssue")), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub Answer(ctx As HttpListenerContext)
        Dim parts = ctx.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim body As String = New StreamReader(ctx.Request.InputStream).ReadToEnd()

        If parts(0) = "login" Then
            ' In this stub any request to /login starts a session at once, without a username,
            ' password or captcha, unlike the real GST portal, whose sign-in requires all three.
            Dim token As String = Guid.NewGuid().ToString("N")
            Sessions.Add(token)
            ctx.Response.Headers.Add("Set-Cookie", "AuthToken=" & token & "; Path=/")
            ctx.Response.Redirect("/dashboard")
            ctx.Response.Close()
            Return
        End If

        If parts(0) = "api" Then
            Dim cookie = ctx.Request.Cookies("AuthToken")
            If cookie Is Nothing OrElse Not Sessions.Contains(cookie.Value) Then
                Send(ctx, 401, "application/json", "{""status"":0,""message"":""Session expired. Please login again.""}")
                Return
            End If
            Select Case parts(1)
                Case "notices"
                    ' The notices of the asked type whose date of issue lies in the range.
                    Dim search = JObject.Parse(body)
                    Dim from As Date = Date.ParseExact(CStr(search("from")), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                    Dim till As Date = Date.ParseExact(CStr(search("to")), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                    Dim found = Notices().Where(Function(n) CStr(n("type")) = CStr(search("type")) AndAlso IssuedOn(n) >= from AndAlso IssuedOn(n) <= till)
                    Send(ctx, 200, "application/json", New JObject(New JProperty("status", 1), New JProperty("data", New JArray(found))).ToString())
                Case "banks", "remitbanks"
                    Send(ctx, 200, "application/json", File.ReadAllText(Path.Combine(DataFolder, parts(1) & ".json")))
                Case "challan"
                    Dim challan = JObject.Parse(body)
                    LastCpin += 1
                    challan("cpin") = LastCpin.ToString()
                    challan("status") = "Generated"
                    Challans.Add(challan)
                    Send(ctx, 200, "application/json", challan.ToString())
                Case Else
                    Send(ctx, 404, "application/json", "{""status"":0,""message"":""No such API.""}")
            End Select
            Return
        End If

        Select Case parts(0)
            Case "dashboard"
                Send(ctx, 200, "text/html", Page("Dashboard", "<h1>Welcome</h1>"))
            Case "notices"
                If parts.Length = 3 Then
                    SendPdf(ctx, parts(1), "Notice " & parts(1))
                    Return
                End If
                ' Ten notices a page; the next button's li is disabled on the last page.
                Dim all = Notices()
                Dim number As Integer = If(ctx.Request.QueryString("page"), "1")
                Dim rows As New StringBuilder
                For Each n In all.Skip((number - 1) * PageSize).Take(PageSize)
                    Dim action As String = If(CStr(n("type")) = "Notice", "getGSTR3A", "dwnldSuppDoc")
                    rows.Append("<tr><td>" & CStr(n("id")) & "</td><td>" & CStr(n("type")) & "</td><td>" & CStr(n("section")) & "</td><td>" & CStr(n("issuedBy")) & "</td><td>" & CStr(n("dateOfIssue")) &
                                "</td><td><a href=""#"">View</a> <a data-ng-click=""" & action & "('" & CStr(n("id")) & "')"" href=""/notices/" & CStr(n("id")) & "/pdf"">Download</a></td></tr>")
                Next
                Dim last As Boolean = number * PageSize >= all.Count
                Send(ctx, 200, "text/html", Page("Notices", "<table><thead><tr><th>Reference ID</th><th>Type</th><th>Section</th><th>Issued by</th><th>Date of issue</th><th>Action</th></tr></thead><tbody>" & rows.ToString() & "</tbody></table>" &
                     "<ul class=""pagination""><li class=""" & If(last, "page-item disabled", "page-item") & """><a class=""page-link"" ng-switch-when=""next"" href=""/notices?page=" & (number + 1) & """>Next</a></li></ul>"))
            Case "challans"
                If parts.Length = 3 Then
                    SendPdf(ctx, parts(1), "Challan " & parts(1))
                ElseIf parts.Length = 2 Then
                    Send(ctx, 200, "text/html", Page("Challan " & parts(1), "<p>CPIN " & parts(1) & "</p><button onclick=""location.href='/challans/" & parts(1) & "/pdf'"">Download</button>"))
                Else
                    ' Enter in the cpin box lists the challan whose CPIN it holds.
                    Dim known = String.Join(",", Challans.Select(Function(c) "'" & CStr(c("cpin")) & "'"))
                    Send(ctx, 200, "text/html", Page("Challan History", "<input id=""cpin"" onkeydown=""if(event.key==='Enter'&&[" & known & "].indexOf(this.value)>=0){document.getElementById('result').innerHTML='<a href=&quot;/challans/'+this.value+'&quot;>'+this.value+'</a>';}""><div id=""result""></div>"))
                End If
            Case Else
                Send(ctx, 404, "text/html", Page("Not found", "<h1>Not found</h1>"))
        End Select
    End Sub
End Module
