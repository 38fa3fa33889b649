' Gathers machine information, compresses strings, posts to HTTP endpoints, builds invoice QR
' payloads and routes digital-signature work to one of three vendor back ends, all as instance
' methods of BusyLib. HTTP callers pass request headers as an XML string: a Headers root holding
' Header elements. ReadHeaderXML turns that string into two parallel 1-based collections, and
' MakeHeaderXMLStr returns the response headers in the same shape. The signature methods branch on
' the VENDOR_ constants: two vendors are reached by loading an assembly from the application
' folder and calling it late-bound, and the third is reached through BusyDSC. The instance field
' DEBUG_MODE, set by UpdateDebugMode, turns on diagnostic message boxes in the vendor code. Many
' of the methods that reach the system, network or files catch their own exceptions and report
' through a ByRef message or a fallback string.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Reflection
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Drawing.Printing


Public Class BusyLib
    ''' <summary>
    ''' Value returned by GetNetLibCompatibilityVer.
    ''' </summary>
    Public Const NETLIB_COMPATIBILITY_VER = 1

    ''' <summary>
    ''' Restart Manager entry points, used here only by GetAppListUsingFile. A session is started,
    ''' the file is registered as a resource, the processes holding it are listed, and the session
    ''' is ended. Each call returns a Win32 error code, with 0 meaning success.
    ''' </summary>
    <Runtime.InteropServices.DllImport("rstrtmgr.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Private Shared Function RmStartSession(ByRef pSessionHandle As UInteger, dwSessionFlags As Integer, strSessionKey As String) As Integer
    End Function

    <Runtime.InteropServices.DllImport("rstrtmgr.dll")>
    Private Shared Function RmEndSession(pSessionHandle As UInteger) As Integer
    End Function

    <Runtime.InteropServices.DllImport("rstrtmgr.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Private Shared Function RmRegisterResources(pSessionHandle As UInteger, nFiles As UInteger, rgsFilenames As String(), nApplications As UInteger, <Runtime.InteropServices.[In]> rgApplications As RM_UNIQUE_PROCESS(), nServices As UInteger, rgsServiceNames As String()) As Integer
    End Function

    ''' <summary>
    ''' The array is marshalled in both directions so the native side can fill it. pnProcInfo
    ''' carries the array capacity in and the filled count out.
    ''' </summary>
    <Runtime.InteropServices.DllImport("rstrtmgr.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Private Shared Function RmGetList(dwSessionHandle As UInteger, ByRef pnProcInfoNeeded As UInteger, ByRef pnProcInfo As UInteger, <Runtime.InteropServices.[In], Runtime.InteropServices.Out> rgAffectedApps As RM_PROCESS_INFO(), ByRef lpdwRebootReasons As UInteger) As Integer
    End Function

    ''' <summary>
    ''' Native name limits in characters. The structure fields below reserve one more character for
    ''' the terminating null, giving 256 and 64.
    ''' </summary>
    Private Const CCH_RM_MAX_APP_NAME As Integer = 255
    Private Const CCH_RM_MAX_SVC_NAME As Integer = 63

    Public Enum RM_APP_TYPE
        RmUnknownApp = 0
        RmMainWindow = 1
        RmOtherWindow = 2
        RmService = 3
        RmExplorer = 4
        RmConsole = 5
        RmCritical = 1000
    End Enum

    ''' <summary>
    ''' Sequential layout so the fields line up with the native record. The record holds a process
    ''' id plus its start time, which together tell apart processes that reuse an id.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure RM_UNIQUE_PROCESS
        Public dwProcessId As Integer
        Public ProcessStartTime As System.Runtime.InteropServices.FILETIME
    End Structure

    ''' <summary>
    ''' Matches the native record filled by RmGetList. The two names are inline fixed-size character
    ''' buffers rather than pointers, and bRestartable is marshalled as a 4-byte Win32 BOOL.
    ''' Changing any field type or size shifts every later field and corrupts the returned array.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Public Structure RM_PROCESS_INFO
        Public Process As RM_UNIQUE_PROCESS
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=CCH_RM_MAX_APP_NAME + 1)>
        Public strAppName As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=CCH_RM_MAX_SVC_NAME + 1)>
        Public strServiceShortName As String
        Public ApplicationType As RM_APP_TYPE
        Public AppStatus As UInteger
        Public TSSessionId As UInteger
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Bool)>
        Public bRestartable As Boolean
    End Structure

    Public Function GetNetLibCompatibilityVer() As Integer
        GetNetLibCompatibilityVer = NETLIB_COMPATIBILITY_VER
    End Function

    ''' <summary>
    ''' Vendor identifiers accepted by the dispatch methods below; DSCVendorID2Name maps each one to
    ''' its display name.
    ''' </summary>
    Public Const VENDOR_BRASATIA As Integer = 1
    Public Const VENDOR_BLOCKEDGE As Integer = 2
    Public Const VENDOR_BUSY As Integer = 3
    Public Const DSC_ERR_CODE_NO_VENDOR As Integer = 1001
    Public Const DSC_ERR_CODE_MULTIPLE_VENDOR As Integer = 1002

    ''' <summary>
    ''' Per-instance flag. When True, the vendor checks, certificate loaders and signers show
    ''' message boxes with paths, certificate lists and error text.
    ''' </summary>
    Public DEBUG_MODE As Boolean

    Public Function UpdateDebugMode(p_DebugMode As Boolean)
        DEBUG_MODE = p_DebugMode
    End Function

    ''' <summary>
    ''' Shows the process working directory and the application base directory in two message boxes.
    ''' The two differ when the program is started from another folder.
    ''' </summary>
    Public Function GetPath()
        MsgBox("Environment.CurrentDirectory-" & Environment.CurrentDirectory)
        MsgBox("AppDomain.CurrentDomain.BaseDirectory-" & AppDomain.CurrentDomain.BaseDirectory)
    End Function

    ''' <summary>
    ''' Returns True once navigation has been started, not once the page has loaded. A malformed URL
    ''' makes the Uri constructor throw, which yields False and the exception text in p_ErrMsg.
    ''' </summary>
    Public Function OpenURLInWebClient(p_Url As String, ByRef p_ErrMsg As String) As Boolean
        Try
            Dim browser As New WebBrowser()
            browser.Navigate(New System.Uri(p_Url))

            OpenURLInWebClient = True
        Catch ex As Exception
            OpenURLInWebClient = False
            p_ErrMsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' p_Msg is handed to the shell as the thing to open, so it has to be a link or path with a
    ''' registered handler; with UseShellExecute the shell picks the program. On failure the error
    ''' text is fixed, and p_ErrNumber comes from the Err object that VB fills when the exception is
    ''' caught.
    ''' </summary>
    Public Function SendMsgToWhatsApp(p_Msg As String, ByRef p_ErrMsg As String, ByRef p_ErrNumber As Long) As Boolean
        Try
            Process.Start(New ProcessStartInfo(p_Msg) With {
            .UseShellExecute = True
        })
            SendMsgToWhatsApp = True
        Catch ex As Exception
            SendMsgToWhatsApp = False
            p_ErrMsg = "Please make sure that WhatsApp Desktop version is installed on this computer."
            p_ErrNumber = Err.Number
        End Try
    End Function

    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetThreadDpiAwarenessContext(dpiContext As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function GetThreadDpiAwarenessContext() As IntPtr
    End Function

    ''' <summary>
    ''' Pseudo-handle values for thread DPI awareness contexts. Only the system-aware one is used,
    ''' and it is passed where an IntPtr is expected.
    ''' </summary>
    Private Const DPI_AWARENESS_CONTEXT_UNAWARE As Integer = -1
    Private Const DPI_AWARENESS_CONTEXT_SYSTEM_AWARE As Integer = -2
    Private Const DPI_AWARENESS_CONTEXT_PER_MONITOR_AWARE As Integer = -3
    Private Const DPI_AWARENESS_CONTEXT_PER_MONITOR_AWARE_V2 As Integer = -4
    <Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function GetDeviceCaps(hdc As IntPtr, nIndex As Integer) As Integer
    End Function
    ''' <summary>
    ''' GetDeviceCaps indexes for logical pixels per inch, horizontally and vertically; only the
    ''' horizontal one is read.
    ''' </summary>
    Private Const LOGPIXELSX As Integer = 88
    Private Const LOGPIXELSY As Integer = 90

    ''' <summary>
    ''' Reads the system DPI and expresses it against the 96 DPI baseline. The thread is switched to
    ''' system-aware first because a DPI-unaware thread is told 96 whatever the display setting is,
    ''' and the original context is restored before returning. Example: dpiX 144 gives 144 / 96 *
    ''' 100 = 150, returned as "150%"; 120 gives "125%". Any exception yields "N.A.".
    ''' </summary>
    Public Function GetScreenScale() As String
        Try
            Dim currentMode As IntPtr = GetThreadDpiAwarenessContext()
            SetThreadDpiAwarenessContext(DPI_AWARENESS_CONTEXT_SYSTEM_AWARE)
            ' A Graphics for window handle zero covers the whole screen, which gives a device
            ' context for the display.
            Dim graphics As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Dim dpiX As Integer = 0
            Dim hdc As IntPtr
            hdc = graphics.GetHdc()
            dpiX = GetDeviceCaps(hdc, LOGPIXELSX)
            ' GetHdc locks the Graphics until ReleaseHdc is called, so the release has to come
            ' before Dispose.
            graphics.ReleaseHdc(hdc)
            graphics.Dispose()
            Dim scalePercent As Integer = CInt((dpiX / 96) * 100)
            SetThreadDpiAwarenessContext(currentMode)
            GetScreenScale = scalePercent.ToString + "%"
        Catch ex As Exception
            GetScreenScale = "N.A."
        End Try
    End Function

    ''' <summary>
    ''' Primary screen size in pixels, for example "1920 x 1080". It is read under the system-aware
    ''' context for the same reason as in GetScreenScale. Any exception yields "N.A.".
    ''' </summary>
    Public Function getScreenResolution() As String
        Try
            Dim currentMode As IntPtr = GetThreadDpiAwarenessContext()
            SetThreadDpiAwarenessContext(DPI_AWARENESS_CONTEXT_SYSTEM_AWARE)
            Dim resolution As String = My.Computer.Screen.Bounds.Width.ToString & " x " & My.Computer.Screen.Bounds.Height.ToString
            SetThreadDpiAwarenessContext(currentMode)
            getScreenResolution = resolution
        Catch ex As Exception
            getScreenResolution = "N.A."
        End Try
    End Function

    Public Function GetLatestSqlServer() As String
        Dim retVal As String
        retVal = ""

        Try
            ' Late-bound COM access to the WMI scripting locator on the local machine (".") in the
            ' root\cimv2 namespace.
            Dim wmiService = CreateObject("WbemScripting.SWbemLocator").ConnectServer(".", "root\cimv2")
            Dim services = wmiService.ExecQuery("SELECT * FROM Win32_Service WHERE Name LIKE 'MSSQL%'")

            For Each service In services
                Dim serviceName = service.Properties_("Name").Value.ToString()

                ' Determine the instance name and connection string
                Dim instanceName As String
                ' The default instance runs as service MSSQLSERVER and named instances as MSSQL$
                ' followed by the name. Any other service matching the LIKE pattern is skipped.
                ' Example: MSSQL$SALES gives instance SALES.
                If serviceName.Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase) Then
                    instanceName = "MSSQLSERVER"
                ElseIf serviceName.StartsWith("MSSQL$", StringComparison.OrdinalIgnoreCase) Then
                    instanceName = serviceName.Substring("MSSQL$".Length)
                Else
                    Continue For
                End If

                ' The default instance is addressed by machine name alone and a named one as
                ' MACHINE\INSTANCE. The 5-second connect timeout limits the wait on each stopped
                ' or unreachable instance, which the inner Catch then skips.
                Dim dataSource = If(instanceName = "MSSQLSERVER", Environment.MachineName, Environment.MachineName & "\" & instanceName)
                Dim connStr = "Data Source=" & dataSource & ";Integrated Security=True;Connect Timeout=5;"

                Try
                    Using connection As New SqlConnection(connStr)
                        connection.Open()

                        Using cmd As New SqlCommand("SELECT @@VERSION", connection)
                            ' Picks the product line and its four-digit year, for example
                            ' "Microsoft SQL Server 2017", out of the full @@VERSION banner.
                            Dim versionMatch = Regex.Match(Convert.ToString(cmd.ExecuteScalar()), "Microsoft SQL Server\s+\d{4}")
                            If versionMatch.Success Then
                                Dim version = versionMatch.Value
                                ' Every match shares the same prefix, so the comparison is decided
                                ' by the year: "...2019" beats "...2017". The first match is
                                ' always kept because retVal starts empty.
                                If retVal.Equals("") OrElse version.CompareTo(retVal) > 0 Then
                                    retVal = version
                                End If
                            End If
                        End Using
                    End Using
                Catch ex As Exception
                    ' Ignore errors for unreachable instances
                End Try
            Next

            If Not String.IsNullOrEmpty(retVal) Then
                GetLatestSqlServer = retVal
            Else
                GetLatestSqlServer = "N.A."
            End If
        Catch ex2 As Exception
            GetLatestSqlServer = "ERROR: " & ex2.Message
        End Try

    End Function

    ''' <summary>
    ''' Uses Restart Manager to list the applications that currently have p_filePath open, joined
    ''' with ":". Every failure sets p_ErrMsg and leaves the returned string as Nothing, so callers
    ''' need p_ErrMsg to tell failure from an empty list.
    ''' </summary>
    Public Function GetAppListUsingFile(p_filePath As String, ByRef p_ErrMsg As String) As String
        Dim retVal As String
        Dim handle As UInteger
        Dim key As String = Guid.NewGuid().ToString()

        Dim res As Integer = RmStartSession(handle, 0, key)
        ' No session exists yet, so there is nothing to end. Every exit after this point goes
        ' through the Finally that ends the session.
        If res <> 0 Then
            p_ErrMsg = "Could not start Restart Manager session."
            Exit Function
        End If

        Try
            Dim resources As String() = New String() {p_filePath}
            ' Registers only the one file; no processes or services are registered.
            res = RmRegisterResources(handle, CUInt(resources.Length), resources, 0, Nothing, 0, Nothing)
            If res <> 0 Then
                p_ErrMsg = "Could not register resource."
                Exit Function
            End If

            Dim processInfoNeeded As UInteger = 0
            Dim processInfo As UInteger = 0
            Dim rebootReasons As UInteger = 0
            Dim processInfoArray As RM_PROCESS_INFO() = Nothing

            ' This first call passes a null array and asks only for the count. It returns 0 when
            ' no process holds the file, which leaves processInfoArray as Nothing and the result
            ' as an empty string. Otherwise it returns ERROR_MORE_DATA with the needed count in
            ' processInfoNeeded.
            res = RmGetList(handle, processInfoNeeded, processInfo, Nothing, rebootReasons)

            If res = &HEA Then ' ERROR_MORE_DATA
                ' Allocate enough space to receive the processes information.
                processInfoArray = New RM_PROCESS_INFO(processInfoNeeded - 1) {}
                ' processInfo tells the second call how many entries the array holds, and on
                ' return it holds how many were filled, which bounds the loop below. If more
                ' processes opened the file between the two calls, the second call fails and its
                ' code is reported.
                processInfo = processInfoNeeded

                res = RmGetList(handle, processInfoNeeded, processInfo, processInfoArray, rebootReasons)
                If res = 0 Then ' ERROR_SUCCESS

                Else
                    p_ErrMsg = "Could not list processes. Error code: " & res
                    Exit Function
                End If
            ElseIf res <> 0 Then
                p_ErrMsg = "Could not list processes. Error code: " & res
                Exit Function
            End If

            retVal = ""
            If processInfoArray IsNot Nothing Then
                ' Example: two entries named A and B give "A:B"; a single entry gives its name
                ' with no separator.
                For i As Integer = 0 To processInfo - 1
                    If i = 0 Then
                        retVal = processInfoArray(i).strAppName
                    Else
                        retVal = retVal & ":" & processInfoArray(i).strAppName
                    End If
                Next
            End If

            GetAppListUsingFile = retVal
        Catch ex As Exception
            p_ErrMsg = ex.Message
            Exit Function
        Finally
            ' Runs on every path after a successful start, including the Exit Function statements
            ' inside the Try.
            RmEndSession(handle)
        End Try
    End Function

    ''' <summary>
    ''' Reports True if a process with the name given to GetProcessesByName is running. It also
    ''' reports True if any folder under the user's LocalAppData\Packages contains "whatsapp" in its
    ''' name, in any letter case. Exceptions, such as a missing Packages folder, yield False after
    ''' the message is written to the console.
    ''' </summary>
    Public Function checkIfWhatsAppInstalled() As Boolean
        Try
            Dim processes As Process() = Process.GetProcessesByName("WhatsApp")
            If processes.Length > 0 Then
                Return True
            Else
                Dim packagesPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Packages")
                Dim directories As String() = System.IO.Directory.GetDirectories(packagesPath)
                If Not System.IO.Directory.Exists(packagesPath) Then
                    Return False
                End If

                For Each directory As String In directories
                    If Path.GetFileName(directory).ToLower().Contains("whatsapp") Then
                        Return True
                    End If
                Next

                Return False
            End If
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Collects version strings from the .NET Framework setup registry keys and returns the
    ''' greatest one by text ordering, not by numeric version parts. Returns ".NET Framework not
    ''' found" when nothing is found, or "Error: " plus the message on failure.
    ''' </summary>
    Public Function GetHighestDotNetVersion() As String
        Try
            Dim installedVersions As New List(Of String)()

            ' Check for versions prior to .NET 4.5
            Using ndpKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\")
                If ndpKey IsNot Nothing Then
                    ' A key such as v2.0.50727 or v4 may carry a Version value itself and also in
                    ' child keys such as Client and Full. Every non-empty one is added, so the
                    ' list can hold duplicates.
                    For Each versionKeyName As String In ndpKey.GetSubKeyNames()
                        If versionKeyName.StartsWith("v") Then
                            Dim versionKey As RegistryKey = ndpKey.OpenSubKey(versionKeyName)
                            If versionKey IsNot Nothing Then
                                Dim version As String = TryCast(versionKey.GetValue("Version"), String)
                                If Not String.IsNullOrEmpty(version) Then
                                    installedVersions.Add(version)
                                End If

                                ' Check for subkeys inside each version key
                                For Each subKeyName As String In versionKey.GetSubKeyNames()
                                    Dim subKey As RegistryKey = versionKey.OpenSubKey(subKeyName)
                                    If subKey IsNot Nothing Then
                                        version = TryCast(subKey.GetValue("Version"), String)
                                        If Not String.IsNullOrEmpty(version) Then
                                            installedVersions.Add(version)
                                        End If
                                        subKey.Close()
                                    End If
                                Next
                                versionKey.Close()
                            End If
                        End If
                    Next
                End If
            End Using

            ' Check for .NET Framework 4.5 and newer
            Using ndpKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")
                If ndpKey IsNot Nothing Then
                    Dim release As Object = ndpKey.GetValue("Release")
                    If release IsNot Nothing Then
                        ' The Release number is reported as-is inside the text rather than mapped
                        ' to a version.
                        Dim releaseKey As Integer = Convert.ToInt32(release)
                        ' Version numbers for newer versions are not simple, so just mark it as .NET 4.5 or later
                        installedVersions.Add("4.5+ (Release: " & releaseKey & ")")
                    End If
                End If
            End Using

            If installedVersions.Count > 0 Then
                ' Find and return the highest version
                GetHighestDotNetVersion = installedVersions.OrderByDescending(Function(v) v).First()
            Else
                GetHighestDotNetVersion = ".NET Framework not found"
            End If
        Catch ex As Exception
            GetHighestDotNetVersion = "Error: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' GZip-compresses p_Str and returns the result as Base64. WriteLine appends a line break, so
    ''' UnzipStr on this output gives the original text plus the writer's newline. ZipStrEncoding
    ''' output round-trips exactly.
    ''' </summary>
    Public Function ZipStr(p_Str As String) As String
        Dim bytes() As Byte

        Using msi As New MemoryStream
            Using gs As New GZipStream(msi, CompressionMode.Compress)
                Using sw As New StreamWriter(gs)
                    sw.WriteLine(p_Str)
                    ' Closing the writer also closes the GZipStream, which writes the last
                    ' compressed block and the gzip trailer into msi. ToArray is read only after
                    ' that, and it still works on a closed MemoryStream.
                    sw.Close()
                    bytes = msi.ToArray()
                End Using
            End Using
        End Using
        Return Convert.ToBase64String(bytes)
    End Function

    ''' <summary>
    ''' Copies in chunks the size of p_Bytes until Read returns 0, which marks the end of p_Src. A
    ''' zero-length buffer makes the first Read return 0, so nothing is copied.
    ''' </summary>
    Public Shared Sub CopyTo(p_Src As Stream, p_Dest As Stream, p_Bytes As Byte())
        Dim count As Integer
        count = p_Src.Read(p_Bytes, 0, p_Bytes.Length)
        While count <> 0
            p_Dest.Write(p_Bytes, 0, count)
            count = p_Src.Read(p_Bytes, 0, p_Bytes.Length)
        End While
    End Sub

    ''' <summary>
    ''' Gives the same output shape as ZipStr, but from the UTF-8 bytes of p_Str with no added line
    ''' break. The source array doubles as the copy buffer, and because it is exactly the stream
    ''' length the whole string is copied in one Read. An empty string still produces a valid gzip
    ''' stream.
    ''' </summary>
    Public Function ZipStrEncoding(p_Str As String) As String
        Dim bytes() As Byte
        bytes = Encoding.UTF8.GetBytes(p_Str)
        Using msi As New MemoryStream(bytes)
            Using mso As New MemoryStream()
                Using gs As New GZipStream(mso, CompressionMode.Compress)
                    CopyTo(msi, gs, bytes)
                End Using
                ' ToArray comes after the GZipStream Using block ends, because only disposing the
                ' GZipStream writes the final block and trailer.
                ZipStrEncoding = Convert.ToBase64String(mso.ToArray())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reverses ZipStr and ZipStrEncoding: Base64 decode, gunzip, then read the text with
    ''' StreamReader, which defaults to UTF-8. Invalid Base64 or gzip data throws to the caller,
    ''' since there is no handler here.
    ''' </summary>
    Public Function UnzipStr(p_Str As String) As String
        Dim bytes() As Byte
        bytes = Convert.FromBase64String(p_Str)

        Using msi As New MemoryStream(bytes)
            Using gs As New GZipStream(msi, CompressionMode.Decompress)
                Using sr As New StreamReader(gs)
                    UnzipStr = sr.ReadToEnd()
                    sr.Close()
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Posts the Base64 text of the file at p_FilePath to p_URL, adding the headers from
    ''' p_ReqHeaderXML. Success means HTTP 200 with a body other than "F". For "F", the reason is
    ''' read from the Description response header. A 200 response returns all response headers in
    ''' p_ResponseXML; another status returned without an exception leaves it an empty Headers
    ''' element. Exceptions, including malformed header XML, give False and the message.
    ''' </summary>
    Public Function UploadFile(p_FileName As String, p_FilePath As String, p_URL As String, p_ReqHeaderXML As String, ByRef p_ResponseXML As String, ByRef p_ErrMsg As String) As Boolean
        Try
            Dim myHeaderCol As New VB.Collection
            Dim myHeaderValCol As New VB.Collection
            Dim reqHeaderCol As New VB.Collection
            Dim reqHeaderValCol As New VB.Collection

            Dim requestObj As HttpWebRequest
            Dim responseObj As HttpWebResponse

            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim sr As StreamReader

            requestObj = WebRequest.Create(p_URL)
            ' The body is the ASCII text of the Base64 encoding, not the raw file bytes.
            ' ContentLength is therefore the encoded length, about four thirds of the file size.
            Dim bytereq() As Byte = ConvertFileToBase64Bytes(p_FilePath)
            requestObj.ContentLength = bytereq.Length

            requestObj.Method = "POST"

            ' The type comes from the last three characters of p_FileName, ignoring case.
            ' "scan.Pdf" gives application/pdf and "a.jpg" gives application/jpg. "photo.jpeg"
            ' ends in "PEG" and falls back to text/xml.
            If UCase(Right(p_FileName, 3)) = "PDF" Then
                requestObj.ContentType = "application/pdf"
            ElseIf UCase(Right(p_FileName, 3)) = "JPG" Then
                requestObj.ContentType = "application/jpg"
            Else
                requestObj.ContentType = "text/xml"
            End If

            Dim cnt As Integer
            Dim i As Integer
            Dim myKey As String
            ReadHeaderXML(p_ReqHeaderXML, reqHeaderCol, reqHeaderValCol)

            cnt = reqHeaderCol.Count
            ' VB collections are 1-based. ReadHeaderXML fills both collections in step, so index i
            ' pairs a caption with its value.
            For i = 1 To cnt
                myKey = reqHeaderCol.Item(i)
                requestObj.Headers(myKey) = reqHeaderValCol.Item(i)
            Next

            ' Headers and ContentLength are all set before GetRequestStream, since HttpWebRequest
            ' rejects header changes once the request stream has been opened.
            requestStream = requestObj.GetRequestStream()
            requestStream.Write(bytereq, 0, bytereq.Length)

            requestStream.Close()

            responseObj = requestObj.GetResponse()

            If responseObj.StatusCode = HttpStatusCode.OK Then
                responseStream = responseObj.GetResponseStream()
                sr = New StreamReader(responseStream)

                ' The whole body is compared, so only exactly "F" counts as failure; "F" followed
                ' by a newline counts as success.
                If sr.ReadToEnd = "F" Then
                    UploadFile = False
                    p_ErrMsg = responseObj.Headers("Description")
                Else
                    UploadFile = True
                End If

                cnt = responseObj.Headers.Count
                ' WebHeaderCollection is 0-based while the VB collections are 1-based, hence i -
                ' 1.
                For i = 1 To cnt
                    myHeaderCol.Add(responseObj.Headers.GetKey(i - 1))
                    myHeaderValCol.Add(responseObj.Headers.Get(i - 1))
                Next
            Else
                UploadFile = False
                p_ErrMsg = responseObj.StatusDescription
            End If

            p_ResponseXML = MakeHeaderXMLStr(myHeaderCol, myHeaderValCol)

            responseObj.Close()
            requestObj = Nothing
            responseObj = Nothing

            myHeaderCol = Nothing
            myHeaderValCol = Nothing
            reqHeaderCol = Nothing
            reqHeaderValCol = Nothing
        Catch ex As Exception
            UploadFile = False
            p_ErrMsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Posts p_BodyStr as UTF-8 JSON to p_URL with the headers from p_ReqHeaderXML. On HTTP 200 it
    ''' returns True, with the response body in p_ResponseStr and all response headers in
    ''' p_RespHeaderXML in the Headers XML shape. Any other status returns False with the status
    ''' description, and exceptions return False with the message.
    ''' </summary>
    Public Function CallEasyEcomAPI(p_URL As String, p_ReqHeaderXML As String, p_BodyStr As String, ByRef p_RespHeaderXML As String, ByRef p_ResponseStr As String, ByRef p_ErrMsg As String) As Boolean
        Try
            Dim myHeaderCol As New VB.Collection
            Dim myHeaderValCol As New VB.Collection
            Dim reqHeaderCol As New VB.Collection
            Dim reqHeaderValCol As New VB.Collection

            Dim requestObj As HttpWebRequest
            Dim responseObj As HttpWebResponse

            Dim requestStream As Stream
            Dim responseStream As Stream
            Dim sr As StreamReader

            ' This setting is process-wide: it enables TLS 1.0, 1.1 and 1.2 for every later
            ' HttpWebRequest in the process, not only for this call.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or
                       SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            ' ContentLength is the UTF-8 byte count, not the character count; "é" is one character
            ' but two bytes.
            Dim bytereq() As Byte = Encoding.UTF8.GetBytes(p_BodyStr)

            requestObj = WebRequest.Create(p_URL)
            requestObj.ContentLength = bytereq.Length

            requestObj.Method = "POST"

            requestObj.ContentType = "application/json"

            Dim cnt As Integer
            Dim i As Integer
            Dim myKey As String
            ReadHeaderXML(p_ReqHeaderXML, reqHeaderCol, reqHeaderValCol)

            cnt = reqHeaderCol.Count
            For i = 1 To cnt
                myKey = reqHeaderCol.Item(i)
                requestObj.Headers(myKey) = reqHeaderValCol.Item(i)
            Next

            requestStream = requestObj.GetRequestStream()
            requestStream.Write(bytereq, 0, bytereq.Length)


            requestStream.Close()

            responseObj = requestObj.GetResponse()

            If responseObj.StatusCode = HttpStatusCode.OK Then
                responseStream = responseObj.GetResponseStream()
                sr = New StreamReader(responseStream)
                p_ResponseStr = sr.ReadToEnd()
                cnt = responseObj.Headers.Count
                For i = 1 To cnt
                    myHeaderCol.Add(responseObj.Headers.GetKey(i - 1))
                    myHeaderValCol.Add(responseObj.Headers.Get(i - 1))
                Next
                CallEasyEcomAPI = True
            Else
                CallEasyEcomAPI = False
                p_ErrMsg = responseObj.StatusDescription
            End If

            p_RespHeaderXML = MakeHeaderXMLStr(myHeaderCol, myHeaderValCol)

            responseObj.Close()
            requestObj = Nothing
            responseObj = Nothing

            myHeaderCol = Nothing
            myHeaderValCol = Nothing
            reqHeaderCol = Nothing
            reqHeaderValCol = Nothing
        Catch ex As Exception
            CallEasyEcomAPI = False
            p_ErrMsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the Base64 text of the file as ASCII bytes. Every 3 input bytes become 4 characters
    ''' and the last partial group is padded, so a 10-byte file becomes 16 bytes.
    ''' </summary>
    Public Function ConvertFileToBase64Bytes(FilePath As String) As Byte()
        Dim base64EncodedString As String = Convert.ToBase64String(IO.File.ReadAllBytes(FilePath))
        Return Encoding.ASCII.GetBytes(base64EncodedString)
    End Function

    ''' <summary>
    ''' An empty or null path throws before the Try, so that exception reaches the caller. Every
    ''' other failure returns Nothing, such as a missing file or a file over Integer.MaxValue bytes
    ''' that Convert.ToInt32 rejects.
    ''' </summary>
    Public Function ConvertFiletoBytes(FilePath As String) As Byte()
        Dim buffer As Byte() = Nothing

        If String.IsNullOrEmpty(FilePath) Then
            Throw New ArgumentNullException("FilePath", "File Name Cannot be Null or Empty")
        End If

        Try
            Dim fileInfo As New IO.FileInfo(FilePath)
            Dim numBytes As Long = fileInfo.Length
            Using fStream As New IO.FileStream(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim br As New IO.BinaryReader(fStream)
                buffer = br.ReadBytes(Convert.ToInt32(numBytes))
                numBytes = 0
                fStream.Close()
                fStream.Dispose()
                br.Close()
            End Using
            ConvertFiletoBytes = buffer
        Catch
            ConvertFiletoBytes = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Parses a Headers root holding Header elements, each with HeaderCaption and HeaderValue
    ''' children, into two new parallel collections. The path is relative to the document, so if the
    ''' root is not named Headers nothing is read. A Header missing either child makes InnerText
    ''' throw. That error and malformed XML surface as exceptions in the calling method's handler.
    ''' </summary>
    Private Function ReadHeaderXML(p_XMLStr As String, ByRef p_HeaderCol As VB.Collection, ByRef p_HeaderValCol As VB.Collection)

        Dim myDoc As New XmlDocument
        Dim NodeList As XmlNodeList
        Dim Node As XmlNode
        Dim HeaderCap As String
        Dim HeaderVal As String

        ' The ByRef collections are replaced with new ones, so anything the caller put in them is
        ' discarded.
        p_HeaderCol = New VB.Collection
        p_HeaderValCol = New VB.Collection

        myDoc.LoadXml(p_XMLStr)

        NodeList = myDoc.SelectNodes("Headers/Header")

        For Each Node In NodeList
            HeaderCap = Node.Item("HeaderCaption").InnerText
            HeaderVal = Node.Item("HeaderValue").InnerText

            p_HeaderCol.Add(HeaderCap)
            p_HeaderValCol.Add(HeaderVal)
        Next

        NodeList = Nothing

    End Function

    ''' <summary>
    ''' Builds the shape that ReadHeaderXML reads, with one Header per index; p_HeaderValCol needs
    ''' at least as many items as p_HeaderCol. The declaration is added to the document, but the
    ''' result is the root element's OuterXml, so the returned string carries no XML declaration.
    ''' Empty collections give an empty Headers element.
    ''' </summary>
    Private Function MakeHeaderXMLStr(p_HeaderCol As VB.Collection, p_HeaderValCol As VB.Collection) As String

        Dim myDoc As New XmlDocument
        Dim ChildNode As XmlNode
        Dim SubChildNode As XmlNode
        Dim xmlOuterdecl As XmlDeclaration
        Dim xmlElem As XmlElement
        Dim i As Integer

        xmlOuterdecl = myDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
        myDoc.AppendChild(xmlOuterdecl)

        xmlElem = myDoc.CreateElement("Headers")
        myDoc.AppendChild(xmlElem)

        With p_HeaderCol
            For i = 1 To .Count
                ChildNode = myDoc.CreateElement("Header")

                SubChildNode = myDoc.CreateElement("HeaderCaption")
                SubChildNode.InnerText = p_HeaderCol.Item(i)
                ChildNode.AppendChild(SubChildNode)

                SubChildNode = myDoc.CreateElement("HeaderValue")
                SubChildNode.InnerText = p_HeaderValCol.Item(i)
                ChildNode.AppendChild(SubChildNode)

                xmlElem.AppendChild(ChildNode)
            Next
        End With

        MakeHeaderXMLStr = xmlElem.OuterXml

    End Function

    ''' <summary>
    ''' An id outside the three constants matches no Case and leaves the result as Nothing.
    ''' </summary>
    Public Function DSCVendorID2Name(p_Id As Integer) As String
        Select Case p_Id
            Case VENDOR_BRASATIA
                DSCVendorID2Name = "Brasatia"
            Case VENDOR_BLOCKEDGE
                DSCVendorID2Name = "BlockEdge"
            Case VENDOR_BUSY
                DSCVendorID2Name = "BUSY"
        End Select
    End Function

    ''' <summary>
    ''' BUSY is always listed first, followed by Brasatia and BlockEdge when their DLLs sit beside the
    ''' application. The result looks like "BUSY;Brasatia;BlockEdge", with no trailing separator.
    ''' </summary>
    Public Function GetListOfDSCVendors(ByRef p_ListStr As String, ByRef p_ErrMsg As String)
        Dim vendors As New VB.Collection
        Dim Res As Boolean
        Dim cnt As Integer
        Dim i As Integer

        ' This entry is unconditional, so p_ListStr is never empty.
        vendors.Add(VENDOR_BUSY)

        ' Both checks write to the same p_ErrMsg. A message from the first check stays when the
        ' second check succeeds, and is overwritten when the second check fails.
        Res = CheckBrasatiaVendor(p_ErrMsg)
        If Res Then
            vendors.Add(VENDOR_BRASATIA)
        End If

        Res = CheckBlockEdgeVendor(p_ErrMsg)
        If Res Then
            vendors.Add(VENDOR_BLOCKEDGE)
        End If

        p_ListStr = ""
        cnt = vendors.Count
        For i = 1 To cnt
            p_ListStr = p_ListStr + DSCVendorID2Name(vendors(i))
            If i <> vendors.Count Then
                p_ListStr = p_ListStr + ";"
            End If
        Next
        vendors = Nothing
    End Function

    ''' <summary>
    ''' Returns True for any known vendor even when its loader returned Nothing, so callers also
    ''' need to check p_DSCXMLStr. p_ErrMsg is never set here. Unknown vendors return False and
    ''' leave p_DSCXMLStr unchanged.
    ''' </summary>
    Public Function LoadAllDSCOfVendor(p_Vendor As Integer, ByRef p_DSCXMLStr As String, ByRef p_ErrMsg As String) As Boolean
        Select Case p_Vendor
            Case VENDOR_BRASATIA
                p_DSCXMLStr = LoadCertificatesFromBrasatia()
                LoadAllDSCOfVendor = True
            Case VENDOR_BLOCKEDGE
                p_DSCXMLStr = LoadCertificatesFromBlockEdge()
                LoadAllDSCOfVendor = True
            Case VENDOR_BUSY
                p_DSCXMLStr = BusyDSC.LoadCertificatesFromBUSY()
                LoadAllDSCOfVendor = True
            Case Else
                LoadAllDSCOfVendor = False
        End Select
    End Function

    ''' <summary>
    ''' Each branch passes p_ErrMsg through to the vendor check. An unknown vendor returns False
    ''' with p_ErrMsg untouched. Exceptions from the late-bound checks are not caught here.
    ''' </summary>
    Public Function CheckPINOfDSCOfVendor(p_Vendor As Integer, p_DSCSrNo As String, p_DSCPin As String, ByRef p_ErrMsg As String) As Boolean
        Select Case p_Vendor
            Case VENDOR_BRASATIA
                CheckPINOfDSCOfVendor = CheckBrasatiaPIN(p_DSCSrNo, p_DSCPin, p_ErrMsg)
            Case VENDOR_BLOCKEDGE
                CheckPINOfDSCOfVendor = CheckBlockEdgePIN(p_DSCSrNo, p_DSCPin, p_ErrMsg)
            Case VENDOR_BUSY
                CheckPINOfDSCOfVendor = BusyDSC.CheckBUSY_DSC_PIN(p_DSCSrNo, p_DSCPin, p_ErrMsg)
            Case Else
                CheckPINOfDSCOfVendor = False
        End Select
    End Function

    ''' <summary>
    ''' Brasatia receives an empty output path, sign-on "1", and empty reason, location and excluded
    ''' pages. Brasatia identifies the certificate by p_DSCSrNo, while BlockEdge and BUSY use
    ''' p_DSCName.
    ''' </summary>
    Public Function DigitallySignPDF(p_Vendor As Integer, p_FileName As String, p_SignText As String, p_DSCName As String, p_DSCSrNo As String, p_PIN As String, ByVal p_BusyDongleSrNo As String, ByRef p_ErrMsg As String) As Boolean
        ' An unknown vendor returns False without setting p_ErrMsg. p_BusyDongleSrNo reaches only
        ' the VENDOR_BLOCKEDGE branch.
        Select Case p_Vendor
            Case VENDOR_BRASATIA
                DigitallySignPDF = SignPDFwithBrasatia(p_FileName, "", p_SignText, "1", p_DSCSrNo, "", "", p_PIN, "", p_ErrMsg)
            Case VENDOR_BLOCKEDGE
                DigitallySignPDF = SignPDFwithBlockEdge(p_FileName, p_SignText, p_DSCName, p_PIN, p_BusyDongleSrNo, p_ErrMsg)
            Case VENDOR_BUSY
                DigitallySignPDF = BusyDSC.SignPDFwithBUSY(p_FileName, p_SignText, p_DSCName, p_PIN, p_ErrMsg)
            Case Else
                DigitallySignPDF = False
        End Select
    End Function

    ''' <summary>
    ''' Builds a CertificateArr root with one Certificate element per index, each holding Name and
    ''' SrNo children, from two parallel collections. p_ColSrNo needs at least as many items as
    ''' p_ColName. As in MakeHeaderXMLStr, the returned OuterXml omits the declaration.
    ''' </summary>
    Friend Function MakeCertificateXMLStr(p_ColName As VB.Collection, p_ColSrNo As VB.Collection) As String

        Dim myDoc As New XmlDocument
        Dim ChildNode As XmlNode
        Dim SubChildNode As XmlNode
        Dim xmlOuterdecl As XmlDeclaration
        Dim xmlElem As XmlElement
        Dim i As Integer

        xmlOuterdecl = myDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
        myDoc.AppendChild(xmlOuterdecl)

        xmlElem = myDoc.CreateElement("CertificateArr")
        myDoc.AppendChild(xmlElem)

        With p_ColName
            For i = 1 To .Count
                ChildNode = myDoc.CreateElement("Certificate")

                SubChildNode = myDoc.CreateElement("Name")
                SubChildNode.InnerText = p_ColName.Item(i)
                ChildNode.AppendChild(SubChildNode)

                SubChildNode = myDoc.CreateElement("SrNo")
                SubChildNode.InnerText = p_ColSrNo.Item(i)
                ChildNode.AppendChild(SubChildNode)

                xmlElem.AppendChild(ChildNode)
            Next
        End With

        MakeCertificateXMLStr = xmlElem.OuterXml

    End Function

#Region "Digital Sign - BlockEdge"
    ''' <summary>
    ''' Only checks that docSigner.dll exists in the application folder; the DLL is not loaded here.
    ''' </summary>
    Public Function CheckBlockEdgeVendor(ByRef p_ErrMsg As String) As Boolean
        Dim FilePath As String

        FilePath = My.Application.Info.DirectoryPath & "\" & "docSigner.dll"

        If DEBUG_MODE Then
            MsgBox("Blockedge - " & FilePath)
        End If

        If File.Exists(FilePath) Then
            CheckBlockEdgeVendor = True
        Else
            CheckBlockEdgeVendor = False
            p_ErrMsg = "BlockEdge e-Sign application does not exists."
        End If
    End Function
    ''' <summary>
    ''' Loads docSigner.dll from the application folder and calls GetSignatures on a late-bound
    ''' DocSigner.Signature instance. Certificates are identified by name only, so every SrNo is
    ''' empty. Any exception shows a message box and returns Nothing.
    ''' </summary>
    Public Function LoadCertificatesFromBlockEdge() As String
        Dim ColName As New VB.Collection
        Dim ColSrNo As New VB.Collection
        Dim i As Integer

        'Certificate Serial no & Name can be read using blockedge dll.
        Dim dscList() As String
        Dim FilePath As String
        Dim dscListStr As String

        dscListStr = ""

        FilePath = My.Application.Info.DirectoryPath & "\" & "docSigner.dll"
        Try

            Dim obj As Object = Assembly.LoadFile(FilePath).CreateInstance("DocSigner.Signature")
            dscList = obj.GetSignatures()

            For i = 0 To dscList.Length - 1
                ColName.Add(dscList(i))
                ColSrNo.Add("")

                ' Names are joined with no separator; this string is used only for the debug
                ' message box.
                dscListStr = dscListStr & dscList(i)
            Next

            If DEBUG_MODE Then
                MsgBox("Certificates from Blockedge - " & dscListStr)
            End If

            LoadCertificatesFromBlockEdge = MakeCertificateXMLStr(ColName, ColSrNo)
        Catch Exp As Exception
            MsgBox(Exp.Message)
        End Try

    End Function

    Public Function CheckBlockEdgePIN(p_DSCName As String, p_DSCPin As String, ByRef p_ErrMsg As String) As Boolean
        ' There is no handler here, so a missing DLL or a failure inside VerifyPIN reaches the
        ' caller as an exception.
        Dim obj As Object = Assembly.LoadFile(My.Application.Info.DirectoryPath & "\docSigner.dll").CreateInstance("DocSigner.Signature")

        CheckBlockEdgePIN = obj.VerifyPIN(p_DSCPin, p_DSCName, p_ErrMsg)

    End Function

    ''' <summary>
    ''' Returns the late-bound SignDocument result and does not catch exceptions. In debug mode,
    ''' p_ErrMsg is shown whatever the result.
    ''' </summary>
    Public Function SignPDFwithBlockEdge(p_FileName As String, p_SignText As String, p_DSCName As String, p_PIN As String, p_DongleSrNo As String, ByRef p_ErrMsg As String) As Boolean
        Dim obj As Object = Assembly.LoadFile(My.Application.Info.DirectoryPath & "\docSigner.dll").CreateInstance("DocSigner.Signature")
        Dim Res As Boolean

        Res = obj.SignDocument(p_FileName, p_SignText, p_DSCName, p_PIN, True, p_DongleSrNo, p_ErrMsg)
        If DEBUG_MODE Then
            MsgBox("BlockEdge - SignPDF - Err - " & p_ErrMsg)
        End If

        SignPDFwithBlockEdge = Res
    End Function

#End Region

#Region "Digital Sign - Brasatia"

    ''' <summary>
    ''' Only checks that cyvoDexBrasatia.dll is in the application folder.
    ''' </summary>
    Public Function CheckBrasatiaVendor(ByRef p_ErrMsg As String) As Boolean
        Dim FilePath As String

        FilePath = My.Application.Info.DirectoryPath & "\" & "cyvoDexBrasatia.dll"

        If DEBUG_MODE Then
            MsgBox("Brasatia - " & FilePath)
        End If

        If File.Exists(FilePath) Then
            CheckBrasatiaVendor = True
        Else
            CheckBrasatiaVendor = False
            p_ErrMsg = "Brasatia e-Sign application does not exists."
        End If
    End Function

    ''' <summary>
    ''' checkPIN returns a late-bound object: Result holds the outcome and Error_Detail the reason.
    ''' The reason is copied to p_ErrMsg only when Result is False. Exceptions, including a missing
    ''' DLL, reach the caller.
    ''' </summary>
    Public Function CheckBrasatiaPIN(p_DSCSrNo As String, p_DSCPin As String, ByRef p_ErrMsg As String) As Boolean
        Dim asm As Assembly = Assembly.LoadFile(My.Application.Info.DirectoryPath & "\cyvoDexBrasatia.dll")
        Dim obj As Object
        obj = asm.CreateInstance("cyvoDex.Sign")
        Dim objCheck As Object

        objCheck = obj.checkPIN(p_DSCSrNo, p_DSCPin)

        If objCheck.Result = False Then
            p_ErrMsg = objCheck.Error_Detail
        End If

        CheckBrasatiaPIN = objCheck.Result

        objCheck = Nothing
    End Function

    ''' <summary>
    ''' The license is checked before signing. Without a valid license, SignPDF is never called and
    ''' a fixed message is returned. The other arguments are forwarded unchanged in the order
    ''' SignPDF takes them.
    ''' </summary>
    Public Function SignPDFwithBrasatia(p_FileName As String, p_OutFilePath As String, p_SignText As String, p_SignOn As String, p_SrNo As String, p_Reason As String, p_Location As String, p_PIN As String, p_ExcludePageNo As String, ByRef p_ErrMsg As String) As Boolean
        Dim asm As Assembly = Assembly.LoadFile(My.Application.Info.DirectoryPath & "\cyvoDexBrasatia.dll")
        Dim obj As Object
        obj = asm.CreateInstance("cyvoDex.Sign")
        Dim Res As Boolean

        Dim objCheck As Object

        Res = obj.checkLicense()
        If Res Then
            objCheck = obj.SignPDF(p_FileName, p_OutFilePath, p_SignText, p_SignOn, p_SrNo, p_Reason, p_Location, p_PIN, p_ExcludePageNo)

            If objCheck.Result = False Then
                p_ErrMsg = objCheck.Error_Detail
                If DEBUG_MODE Then
                    MsgBox("Brasatia - SignPDF - Err - " & p_ErrMsg)
                End If
            End If

            SignPDFwithBrasatia = objCheck.Result
        Else
            SignPDFwithBrasatia = False
            p_ErrMsg = "Brasatia e-Sign license not valid."
        End If


        obj = Nothing
        objCheck = Nothing
    End Function

    ''' <summary>
    ''' Each string from LoadCertificateStr holds a name and a serial number separated by "/".
    ''' "ABC/123" gives Name ABC and SrNo 123, and "A/B/C" keeps only A and B. An entry with no "/"
    ''' has no second part, so dataArr(1) throws; a message box then shows the error and the method
    ''' returns Nothing.
    ''' </summary>
    Public Function LoadCertificatesFromBrasatia() As String
        Dim ColName As New VB.Collection
        Dim ColSrNo As New VB.Collection
        Dim i As Integer

        'Certificate Serrial no & Name can be read using brasatia dll.
        Dim dscList() As String
        Dim dataArr() As String
        Dim FilePath As String
        Dim dscListStr As String

        dscListStr = ""

        FilePath = My.Application.Info.DirectoryPath & "\" & "cyvoDexBrasatia.dll"

        If DEBUG_MODE Then
            MsgBox("FilePath-" & FilePath)
        End If

        Try

            Dim obj As Object = Assembly.LoadFile(FilePath).CreateInstance("cyvoDex.Sign")
            dscList = obj.LoadCertificateStr()

            For i = 0 To dscList.Length - 1
                dataArr = Split(dscList(i), "/")
                If dataArr.Length > 0 Then
                    ColName.Add(dataArr(0))
                    ColSrNo.Add(dataArr(1))
                End If

                dscListStr = dscListStr & dscList(i)
            Next

            If DEBUG_MODE Then
                MsgBox("Certificates from Brasatia - " & dscListStr)
            End If

            LoadCertificatesFromBrasatia = MakeCertificateXMLStr(ColName, ColSrNo)
        Catch Exp As Exception
            MsgBox(Exp.Message)
        End Try
    End Function

#End Region

#Region "QR Code - e-invoice"
    ''' <summary>
    ''' Builds the tag-length-value payload for the invoice QR code. Tags 1 to 5 carry the seller
    ''' name, VAT number, timestamp, invoice total and tax total as UTF-8 bytes. p_B64Str is the
    ''' Base64 of the joined records, and p_HexStr is the same records as hex text. Each tag adds at
    ''' least two bytes, so the Base64 text is never empty and the result is True whenever no
    ''' exception occurs.
    ''' </summary>
    Public Function GenSaudiArabiaEInvQRcode(p_SellerName As String, p_VATNo As String, p_dateTime As String, p_InvAmt As String, p_TaxAmt As String, ByRef p_B64Str As String, ByRef p_HexStr As String) As Boolean
        Dim resultBytes As New List(Of Byte)

        Dim bytesSellerName() As Byte = Encoding.UTF8.GetBytes(p_SellerName)
        Dim bytesVATNo() As Byte = Encoding.UTF8.GetBytes(p_VATNo)
        Dim bytesDateTime() As Byte = Encoding.UTF8.GetBytes(p_dateTime)
        Dim bytesInvAmt() As Byte = Encoding.UTF8.GetBytes(p_InvAmt)
        Dim bytesTaxAmt() As Byte = Encoding.UTF8.GetBytes(p_TaxAmt)

        ' The tag order is fixed at 1 to 5. A value over 255 UTF-8 bytes makes CByte throw
        ' OverflowException in GetBytesForQRcode, and that exception reaches the caller.
        resultBytes.AddRange(GetBytesForQRcode(1, bytesSellerName))
        resultBytes.AddRange(GetBytesForQRcode(2, bytesVATNo))
        resultBytes.AddRange(GetBytesForQRcode(3, bytesDateTime))
        resultBytes.AddRange(GetBytesForQRcode(4, bytesInvAmt))
        resultBytes.AddRange(GetBytesForQRcode(5, bytesTaxAmt))

        Dim result As String = Convert.ToBase64String(resultBytes.ToArray())
        p_HexStr = GetHexStringForQRcode(bytesSellerName, bytesVATNo, bytesDateTime, bytesInvAmt, bytesTaxAmt)
        p_B64Str = result

        If p_B64Str <> "" Then
            GenSaudiArabiaEInvQRcode = True
        Else
            GenSaudiArabiaEInvQRcode = False
        End If
    End Function

    ''' <summary>
    ''' Record layout is a tag byte, a length byte, then the value bytes. The array bound 1 + Length
    ''' gives 2 + Length elements. Example: tag 1 with "AB" gives 01 02 41 42.
    ''' </summary>
    Private Function GetBytesForQRcode(id As Integer, Value As Byte()) As Byte()
        Dim result(1 + Value.Length) As Byte
        result(0) = CByte(id)
        result(1) = CByte(Value.Length)
        Value.CopyTo(result, 2)
        Return result
    End Function

    ''' <summary>
    ''' Joins the hex records in the same tag order as GenSaudiArabiaEInvQRcode, so the text matches
    ''' its Base64 payload byte for byte.
    ''' </summary>
    Public Function GetHexStringForQRcode(p_SellerName() As Byte, p_VATNo() As Byte, p_DateTimeStr() As Byte, p_InvAmt() As Byte, p_TaxAmt() As Byte) As String
        Dim result As String = ""

        result &= GetTagAsText(1, p_SellerName)
        result &= GetTagAsText(2, p_VATNo)
        result &= GetTagAsText(3, p_DateTimeStr)
        result &= GetTagAsText(4, p_InvAmt)
        result &= GetTagAsText(5, p_TaxAmt)

        Return result
    End Function

    ''' <summary>
    ''' Hex form of one record: two uppercase digits for the tag, two for the length, then the value
    ''' with BitConverter's dashes removed. Tag 1 with "AB" gives "01024142".
    ''' </summary>
    Public Function GetTagAsText(Tag As Integer, Value As Byte()) As String
        Return Tag.ToString("X2") & Value.Length.ToString("X2") & BitConverter.ToString(Value).Replace("-", String.Empty)
    End Function
#End Region

#Region "Image"
    ''' <summary>
    ''' Decodes a Base64 image, which may be a data URL, and saves it as JPEG at p_outputJpgPath.
    ''' Any failure returns False with no message.
    ''' </summary>
    Public Function ConvertBase64StrPngToJpg(p_base64String As String, p_outputJpgPath As String) As Boolean
        Try
            ' For a data URL such as "data:image/png;base64,AAAA", only the text after the first
            ' comma is kept.
            If p_base64String.StartsWith("data:") Then
                Dim commaIndex As Integer = p_base64String.IndexOf(",")
                If commaIndex > -1 Then
                    p_base64String = p_base64String.Substring(commaIndex + 1)
                End If
            End If

            Dim imageBytes As Byte() = Convert.FromBase64String(p_base64String)
            Dim img As Image

            ' Convert Base64 to Image
            Using ms As New MemoryStream(imageBytes)
                ' Image.FromStream needs its stream to stay open for the image's lifetime, so img
                ' is disposed inside this Using block.
                img = Image.FromStream(ms)

                ' Draw image on Bitmap with white background
                Using bmp As New Bitmap(img.Width, img.Height)
                    ' JPEG has no transparency, so the image is drawn over a white fill and
                    ' transparent areas come out white.
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        g.DrawImage(img, 0, 0, img.Width, img.Height)
                    End Using

                    ' Save as JPG
                    bmp.Save(p_outputJpgPath, System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using

                img.Dispose()
            End Using

            ConvertBase64StrPngToJpg = True
        Catch ex As Exception
            ConvertBase64StrPngToJpg = False
        End Try
    End Function
#End Region
End Class
