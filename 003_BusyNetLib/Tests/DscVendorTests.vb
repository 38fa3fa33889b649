Imports BusyNetLib

''' <summary>The vendor DLLs stand in the application folder, so these tests run one at a time.</summary>
Public Class DscVendorTests
    Private ReadOnly busy As New BusyLib

    <Fact>
    Public Sub VendorsAreListedByTheDllsBesideTheLibrary()
        Dim list As String = "", err As String = ""
        ' The vendors are joined with ";" in the order BUSY, Brasatia, BlockEdge.
        busy.GetListOfDSCVendors(list, err)
        Assert.Equal("BUSY;Brasatia;BlockEdge", list)

        Dim folder As String = My.Application.Info.DirectoryPath
        Dim away As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(away)
        ' Moving these two DLLs out of the application folder hides the vendors that need them,
        ' and BUSY stays because it uses neither.
        For Each dll In {"cyvoDexBrasatia.dll", "docSigner.dll"}
            File.Move(Path.Combine(folder, dll), Path.Combine(away, dll))
        Next
        Try
            busy.GetListOfDSCVendors(list, err)
            Assert.Equal("BUSY", list)
            ' Both vendors drop out of the list, yet the expected error names only BlockEdge.
            Assert.Equal("BlockEdge e-Sign application does not exists.", err)
        Finally
            ' Putting the DLLs back in the Finally keeps the other tests able to find them even
            ' when an assertion above fails.
            For Each dll In {"cyvoDexBrasatia.dll", "docSigner.dll"}
                File.Move(Path.Combine(away, dll), Path.Combine(folder, dll))
            Next
        End Try

        Assert.Equal("Brasatia", busy.DSCVendorID2Name(BusyLib.VENDOR_BRASATIA))
        Assert.Equal("BlockEdge", busy.DSCVendorID2Name(BusyLib.VENDOR_BLOCKEDGE))
        Assert.Equal("BUSY", busy.DSCVendorID2Name(BusyLib.VENDOR_BUSY))
        ' An unknown vendor ID gives Nothing, not an empty string.
        Assert.Null(busy.DSCVendorID2Name(9))
    End Sub

    <Fact>
    Public Sub BusyListsChecksAndSignsWithTheStoreCertificate()
        ' This runs make-cert.sh and returns the certificate it put in the current user's store.
        Dim cert = TestFiles.Certificate()
        Dim xml As String = "", err As String = ""
        Assert.True(busy.LoadAllDSCOfVendor(BusyLib.VENDOR_BUSY, xml, err))
        ' BUSY lists each certificate by its simple name and serial number.
        Assert.Contains("<Certificate><Name>" & CertName & "</Name><SrNo>" & cert.SerialNumber & "</SrNo></Certificate>", xml)
        Assert.StartsWith("<CertificateArr>", xml)

        ' BUSY finds the certificate by serial number, then opens its key with the PIN.
        Assert.True(busy.CheckPINOfDSCOfVendor(BusyLib.VENDOR_BUSY, cert.SerialNumber, "1234", err))
        Assert.False(busy.CheckPINOfDSCOfVendor(BusyLib.VENDOR_BUSY, "00BAD0", "1234", err))
        Assert.Equal("DSC with serial no. 00BAD0 not found.", err)

        Dim pdf = TestFiles.Pdf("Invoice", "Signatory", "Terms")
        Assert.True(busy.DigitallySignPDF(BusyLib.VENDOR_BUSY, pdf, "Signatory", CertName, "", "1234", "", err), err)
        ' "Signatory" is first found on page 2 of the three pages, so the one verified signature
        ' is on page 2.
        Assert.Equal({2}, TestFiles.VerifiedSignaturePages(pdf))
        Assert.False(busy.DigitallySignPDF(BusyLib.VENDOR_BUSY, pdf, "Signatory", "Nobody", "", "1234", "", err))
        ' For signing, BUSY finds the certificate by name, not by serial number.
        Assert.Equal("DSC Nobody not found.", err)
    End Sub

    <Fact>
    Public Sub BrasatiaRunsThroughCyvoDexAndItsLicenceIsRefused()
        Dim cert = TestFiles.Certificate()
        Dim xml As String = "", err As String = ""
        ' Under Mono no key is on a hardware device, so Brasatia lists none.
        Assert.True(busy.LoadAllDSCOfVendor(BusyLib.VENDOR_BRASATIA, xml, err))
        Assert.Equal("<CertificateArr />", xml)

        ' Brasatia's PIN check finds the certificate by thumbprint.
        Assert.True(busy.CheckPINOfDSCOfVendor(BusyLib.VENDOR_BRASATIA, cert.Thumbprint, "1234", err))
        ' This 40-hex-digit value has the form of a thumbprint but matches no certificate.
        Assert.False(busy.CheckPINOfDSCOfVendor(BusyLib.VENDOR_BRASATIA, "00112233445566778899AABBCCDDEEFF00112233", "1234", err))
        Assert.Equal("No certificate Found", err)

        Dim pdf = TestFiles.Pdf("Signatory")
        Assert.False(busy.DigitallySignPDF(BusyLib.VENDOR_BRASATIA, pdf, "Signatory", CertName, cert.SerialNumber, "1234", "", err))
        Assert.Equal("Brasatia e-Sign license not valid.", err)
        ' A refused licence adds no signature to the file.
        Assert.Empty(TestFiles.VerifiedSignaturePages(pdf))
    End Sub

    <Fact>
    Public Sub BlockEdgeRunsThroughDocSigner()
        TestFiles.Certificate()
        Dim xml As String = "", err As String = ""
        Assert.True(busy.LoadAllDSCOfVendor(BusyLib.VENDOR_BLOCKEDGE, xml, err))
        ' BlockEdge lists the certificate's name with an empty SrNo, and its PIN check and signing
        ' find the certificate by name.
        Assert.Contains("<Certificate><Name>" & CertName & "</Name><SrNo></SrNo></Certificate>", xml)

        Assert.True(busy.CheckPINOfDSCOfVendor(BusyLib.VENDOR_BLOCKEDGE, CertName, "1234", err))
        Assert.False(busy.CheckPINOfDSCOfVendor(BusyLib.VENDOR_BLOCKEDGE, "Nobody", "1234", err))
        Assert.Equal("Certificate Nobody with its private key not found.", err)

        Dim pdf = TestFiles.Pdf("Invoice", "Signatory")
        Assert.True(busy.DigitallySignPDF(BusyLib.VENDOR_BLOCKEDGE, pdf, "Signatory", CertName, "", "1234", "DONGLE1", err), err)
        Assert.Equal({2}, TestFiles.VerifiedSignaturePages(pdf))
    End Sub

    <Fact>
    Public Sub AnUnknownVendorGivesFalse()
        Dim xml As String = "", err As String = ""
        ' ID 9 is no vendor, so each of the three calls returns False.
        Assert.False(busy.LoadAllDSCOfVendor(9, xml, err))
        Assert.False(busy.CheckPINOfDSCOfVendor(9, "", "", err))
        Assert.False(busy.DigitallySignPDF(9, "", "", "", "", "", "", err))
    End Sub
End Class
