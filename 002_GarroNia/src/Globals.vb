''' <summary>
''' What the GST functions share with the host program. The host logs the user in to the portal,
''' then sets g_AppValidateDetJSONStr (the app-validation details it got when the app was
''' validated) and g_driver (the browser it signed in with).
''' </summary>
Public Module Globals
    Public g_AppValidateDetJSONStr As String
    Public g_driver As IWebDriver

    ''' <summary>One use of a report's API.</summary>
    Public Structure UdtReportAPIUsage
        Public ReportID As Integer
        Public ReportSubType As String
        Public ReportFormat As String
        Public APIStatus As String
        Public ErrMsg As String
    End Structure

    ''' <summary>The folder of the day's log files and of the report API usage counts.</summary>
    Public Function LogFolder() As String
        LogFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log")
        Directory.CreateDirectory(LogFolder)
    End Function

    ''' <summary>Appends p_Msg, with the time, to the day's log file.</summary>
    Public Sub CreateLogFile(p_Msg As String)
        File.AppendAllText(Path.Combine(LogFolder(), Format(Now, "yyyy-MM-dd") & ".txt"), Format(Now, "HH:mm:ss") & ": " & p_Msg)
    End Sub

    Public Function BlankStr(p_Str As String) As Boolean
        BlankStr = Trim(p_Str) = ""
    End Function

    ''' <summary>
    ''' The newest finished file in the browser's download folder (the user's Downloads), or "" when
    ''' there is none.
    ''' </summary>
    Public Function GetLatestDownloadedFilePath() As String
        Dim folder As New DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads"))
        GetLatestDownloadedFilePath = ""
        If folder.Exists Then
            Dim newest = folder.GetFiles().Where(Function(f) f.Extension <> ".crdownload").OrderByDescending(Function(f) f.LastWriteTimeUtc).FirstOrDefault()
            If newest IsNot Nothing Then GetLatestDownloadedFilePath = newest.FullName
        End If
    End Function
End Module
