' Plays the host against the GST portal (the stand-in, started first): signs in, then fetches the
' notices and orders of a type and period, and downloads a challan's PDF.
' Usage: GstExample.exe [portal URL] [type] [CPIN]
Module Program
    Sub Main(args As String())
        Dim url As String = If(args.Length > 0, args(0), "http://127.0.0.1:8097/")
        Using host As New PortalHost(url)
            Dim gst As New GSTFunctions2
            Dim result As Object = Nothing
            Dim search As New Collection From {5007, If(args.Length > 1, args(1), "Notice"), #11/1/2026#, #11/30/2026#, "GSTNoticeOrder"}
            Console.WriteLine("FetchGSTNoticeOrderData: " & gst.FetchGSTNoticeOrderData(host.Cookies(), search, result))
            Console.WriteLine(result(1) & result(2))

            result = New Collection
            Console.WriteLine("DownloadChlnPDF: " & gst.DownloadChlnPDF(New Collection From {5011, If(args.Length > 2, args(2), "26070700000101")}, result))
            Console.WriteLine(result(1) & result(2))
        End Using
    End Sub
End Module
