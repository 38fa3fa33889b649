Imports BusyNetLib

' Lists the DSC vendors beside BusyNetLib and their certificates, then signs a PDF with vendor BUSY.
' Usage: BusyExample.exe input.pdf "certificate name" [text to sign next to]
Module Program
    Sub Main(args As String())
        Dim busy As New BusyLib
        Dim vendors As String = "", certificates As String = "", err As String = ""

        busy.GetListOfDSCVendors(vendors, err)
        Console.WriteLine("Vendors: " & vendors)
        For Each id In {BusyLib.VENDOR_BUSY, BusyLib.VENDOR_BRASATIA, BusyLib.VENDOR_BLOCKEDGE}
            busy.LoadAllDSCOfVendor(id, certificates, err)
            Console.WriteLine(busy.DSCVendorID2Name(id) & ": " & certificates)
        Next

        Dim signed As Boolean = busy.DigitallySignPDF(BusyLib.VENDOR_BUSY, args(0), If(args.Length > 2, args(2), "Signatory"), args(1), "", "", "", err)
        Console.WriteLine("Signed with BUSY: " & signed & " " & err)
    End Sub
End Module
