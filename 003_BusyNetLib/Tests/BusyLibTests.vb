Imports System.Drawing
Imports BusyNetLib
Imports Microsoft.Win32

Public Class BusyLibTests
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own BusyLib.
    ''' </summary>
    Private ReadOnly busy As New BusyLib

    <Fact>
    Public Sub CompatibilityVersionAndDebugMode()
        Assert.Equal(BusyLib.NETLIB_COMPATIBILITY_VER, busy.GetNetLibCompatibilityVer())
        busy.UpdateDebugMode(True)
        Assert.True(busy.DEBUG_MODE)
        ' DEBUG_MODE is reset to False so it does not stay True after the test.
        busy.UpdateDebugMode(False)
        Assert.False(busy.DEBUG_MODE)
    End Sub

    <Fact>
    Public Sub ZipAndUnzipRoundTrip()
        ' The text holds characters outside ASCII, so the round trips also check that the encoding
        ' survives.
        Dim text As String = "Invoice № 42 – ₹ 1,000"
        ' ZipStr's output unzips with a line break added at the end; ZipStrEncoding's does not,
        ' and an empty string comes back empty.
        Assert.Equal(text & Environment.NewLine, busy.UnzipStr(busy.ZipStr(text)))
        Assert.Equal(text, busy.UnzipStr(busy.ZipStrEncoding(text)))
        Assert.Equal("", busy.UnzipStr(busy.ZipStrEncoding("")))

        Dim source As New MemoryStream(Encoding.UTF8.GetBytes(text)), copy As New MemoryStream
        ' The 3-byte buffer is smaller than the text's UTF-8 bytes, so CopyTo must loop over
        ' several reads, splitting multi-byte characters between them.
        BusyLib.CopyTo(source, copy, New Byte(2) {})
        Assert.Equal(text, Encoding.UTF8.GetString(copy.ToArray()))
    End Sub

    ''' <summary>A listener on 127.0.0.1 that answers /ok, /refuse and anything else with 404.</summary>
    Private Function Serve(p_Seen As Dictionary(Of String, String)) As String
        ' Binding a listener to port 0 makes the OS pick a free port. The port is read and
        ' released, then HttpListener takes it.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        ' This background loop answers requests for the rest of the test run; GetContext blocks
        ' until the next request arrives. Each test calls Serve and gets its own port.
        Threading.Tasks.Task.Run(
            Sub()
                While True
                    Dim ctx = listener.GetContext()
                    ' Each request overwrites these entries, so the assertions see the latest
                    ' request.
                    p_Seen("X-Token") = ctx.Request.Headers("X-Token")
                    p_Seen("Content-Type") = ctx.Request.ContentType
                    p_Seen("Body") = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                    ' The body is "T" unless the path is /refuse, where it is "F" with a
                    ' Description header. Any other path gets a 404 status that still carries the
                    ' body "T".
                    Dim answer As String = "T"
                    Select Case ctx.Request.Url.AbsolutePath
                        Case "/ok"
                            ctx.Response.Headers("X-Id") = "7"
                        Case "/refuse"
                            answer = "F"
                            ctx.Response.Headers("Description") = "Bad file"
                        Case Else
                            ctx.Response.StatusCode = 404
                    End Select
                    Dim bytes = Encoding.UTF8.GetBytes(answer)
                    ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                    ctx.Response.Close()
                End While
            End Sub)
        Return "http://127.0.0.1:" & port & "/"
    End Function

    ''' <summary>
    ''' Each HeaderCaption and HeaderValue pair is expected to be sent as a request header, here
    ''' X-Token: abc.
    ''' </summary>
    Private Const HeaderXML As String = "<Headers><Header><HeaderCaption>X-Token</HeaderCaption><HeaderValue>abc</HeaderValue></Header></Headers>"

    <Fact>
    Public Sub UploadFileSendsBase64AndReadsTheAnswer()
        Dim seen As New Dictionary(Of String, String), url = Serve(seen)
        Dim file As String = Path.GetTempFileName()
        ' Byte 250 is above 127, so the body must be the Base64 of the raw bytes, not their text.
        IO.File.WriteAllBytes(file, {1, 2, 3, 250})
        Dim resp As String = "", err As String = ""

        Assert.True(busy.UploadFile("bill.pdf", file, url & "ok", HeaderXML, resp, err), err)
        Assert.Equal("abc", seen("X-Token"))
        ' The content type comes from the file name's extension: bill.pdf gives application/pdf,
        ' and bill.jpg further down gives application/jpg.
        Assert.Equal("application/pdf", seen("Content-Type"))
        Assert.Equal(Convert.ToBase64String({1, 2, 3, 250}), seen("Body"))
        ' resp carries the response headers as XML in the same Header form as the request headers.
        Assert.Contains("<Header><HeaderCaption>X-Id</HeaderCaption><HeaderValue>7</HeaderValue></Header>", resp)

        Assert.False(busy.UploadFile("bill.jpg", file, url & "refuse", HeaderXML, resp, err))
        ' On "F", the error is taken from the response's Description header.
        Assert.Equal("Bad file", err)
        Assert.Equal("application/jpg", seen("Content-Type"))

        Assert.False(busy.UploadFile("bill.xml", file, url & "missing", HeaderXML, resp, err))
        Assert.Contains("404", err)
    End Sub

    <Fact>
    Public Sub CallEasyEcomAPISendsJsonAndReadsTheAnswer()
        Dim seen As New Dictionary(Of String, String), url = Serve(seen)
        Dim respHeaders As String = "", resp As String = "", err As String = ""

        Assert.True(busy.CallEasyEcomAPI(url & "ok", HeaderXML, "{""order"":1}", respHeaders, resp, err), err)
        Assert.Equal("abc", seen("X-Token"))
        Assert.Equal("application/json", seen("Content-Type"))
        ' Unlike UploadFile, the JSON body is sent as it stands, with no Base64 encoding.
        Assert.Equal("{""order"":1}", seen("Body"))
        Assert.Equal("T", resp)
        Assert.Contains("<HeaderCaption>X-Id</HeaderCaption><HeaderValue>7</HeaderValue>", respHeaders)

        Assert.False(busy.CallEasyEcomAPI(url & "missing", HeaderXML, "{}", respHeaders, resp, err))
        Assert.Contains("404", err)
    End Sub

    <Fact>
    Public Sub FilesBecomeBytes()
        ' An empty path throws ArgumentNullException, while a missing file gives Nothing.
        Assert.Throws(Of ArgumentNullException)(Function() busy.ConvertFiletoBytes(""))
        Assert.Null(busy.ConvertFiletoBytes("/nonexistent/file.bin"))
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, {9, 8, 7})
        Assert.Equal(New Byte() {9, 8, 7}, busy.ConvertFiletoBytes(file))
        ' The bytes 9, 8 and 7 make exactly four Base64 characters with no padding, and they are
        ' returned as ASCII bytes.
        Assert.Equal(Encoding.ASCII.GetBytes("CQgH"), busy.ConvertFileToBase64Bytes(file))
    End Sub

    <Fact>
    Public Sub SaudiQRCodeIsTagLengthValue()
        Dim b64 As String = "", hex As String = ""
        Assert.True(busy.GenSaudiArabiaEInvQRcode("Acme", "3001", "2026-12-16", "115.00", "15.00", b64, hex))
        ' Each field is a tag byte, a one-byte length and the text's bytes. For example, tag 01
        ' with length 04 is the 4-character "Acme", and tag 03 with length 0A is the 10-character
        ' date.
        Dim expected As String = "010441636D65" & "020433303031" & "030A323032362D31322D3136" & "0406" & "3131352E3030" & "0505" & "31352E3030"
        Assert.Equal(expected, hex)
        Assert.Equal(expected, BitConverter.ToString(Convert.FromBase64String(b64)).Replace("-", ""))
        ' A 256-character name is one more than a one-byte length can hold, so an
        ' OverflowException is expected.
        Assert.Throws(Of OverflowException)(Function() busy.GenSaudiArabiaEInvQRcode(New String("x"c, 256), "", "", "", "", b64, hex))
    End Sub

    <Fact>
    Public Sub PngBecomesJpgOnWhite()
        Dim png As New Bitmap(2, 1)
        png.SetPixel(0, 0, Color.Transparent)
        png.SetPixel(1, 0, Color.Blue)
        Dim ms As New MemoryStream
        png.Save(ms, Imaging.ImageFormat.Png)
        Dim b64 As String = Convert.ToBase64String(ms.ToArray())
        Dim jpg As String = Path.GetTempFileName() & ".jpg"

        ' Both a bare Base64 string and one with a data-URI prefix are accepted.
        For Each pngText In {b64, "data:image/png;base64," & b64}
            Assert.True(busy.ConvertBase64StrPngToJpg(pngText, jpg))
            Using img As New Bitmap(jpg)
                Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
                ' The transparent pixel must come out near white, not black. The thresholds allow
                ' for JPEG's loss.
                Assert.True(img.GetPixel(0, 0).R > 200 AndAlso img.GetPixel(0, 0).B > 200)
                Assert.True(img.GetPixel(1, 0).B > img.GetPixel(1, 0).R)
            End Using
        Next
        ' Text that is not Base64 gives False instead of throwing.
        Assert.False(busy.ConvertBase64StrPngToJpg("not base64!", jpg))
    End Sub

    <Fact>
    Public Sub HighestDotNetVersionComesFromTheRegistry()
        Const ndp As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP"
        ' Passing False lets DeleteSubKeyTree pass over a missing key, so the test starts with no
        ' NDP key at all.
        Registry.LocalMachine.DeleteSubKeyTree(ndp, False)
        Assert.Equal(".NET Framework not found", busy.GetHighestDotNetVersion())
        Try
            Registry.LocalMachine.CreateSubKey(ndp & "\v3.5").SetValue("Version", "3.5.30729.4926")
            Registry.LocalMachine.CreateSubKey(ndp & "\v4\Client").SetValue("Version", "4.8.04084")
            Registry.LocalMachine.CreateSubKey(ndp & "\v4\Full").SetValue("Release", 528040)
            ' The expected answer is the Version of v4\Client, which is higher than the Version of
            ' v3.5. The Full key carries only a Release value.
            Assert.Equal("4.8.04084", busy.GetHighestDotNetVersion())
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(ndp, False)
        End Try
    End Sub

    <Fact>
    Public Sub WhatsAppIsFoundByItsPackageFolder()
        ' The check goes by a folder under Packages whose name starts with this package prefix.
        ' The _test suffix makes the folder unique to the test.
        Dim package As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Packages", "5319275A.WhatsAppDesktop_test")
        Directory.CreateDirectory(package)
        Try
            Assert.True(busy.checkIfWhatsAppInstalled())
        Finally
            Directory.Delete(package)
        End Try
        Assert.False(busy.checkIfWhatsAppInstalled())
    End Sub

    <Fact>
    Public Sub WhatsAppMessageAndWebClientRunAsTheirCodeSays()
        Dim err As String = "", errNo As Long
        ' Mono's shell has no handler for the whatsapp: scheme.
        Assert.False(busy.SendMsgToWhatsApp("whatsapp://send?text=Hello", err, errNo))
        Assert.Equal("Please make sure that WhatsApp Desktop version is installed on this computer.", err)
        ' A failed launch also sets a non-zero error number.
        Assert.NotEqual(0L, errNo)

        err = ""
        ' A well-formed URL gives True, while text that is not a URL gives False and sets an error
        ' message.
        Assert.True(busy.OpenURLInWebClient("http://127.0.0.1:9/", err), err)
        Assert.False(busy.OpenURLInWebClient("not a url", err))
        Assert.NotEmpty(err)
    End Sub
End Class
