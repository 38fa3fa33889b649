Imports UglyToad.PdfPig.Writer

''' <summary>Certificates and PDFs that the tests make when they run.</summary>
Public Module TestFiles
    ''' <summary>
    ''' The name is used as the script's subject argument and as the key for all lookups by name.
    ''' </summary>
    Public Const CertName As String = "BusyNetLib Test Signer"

    Public Function Certificate() As Security.Cryptography.X509Certificates.X509Certificate2
        ' The script is run from the test output folder, and the test waits for it to finish
        ' before opening the store.
        Process.Start(New ProcessStartInfo("bash", "make-cert.sh """ & CertName & """ 6B2C3D4E") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}).WaitForExit()
        Dim store As New Security.Cryptography.X509Certificates.X509Store(Security.Cryptography.X509Certificates.StoreName.My, Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
        store.Open(Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
        ' FindBySubjectName matches part of the subject, and validOnly False accepts a certificate
        ' that is not trusted. If the store holds no match, indexing (0) throws.
        Return store.Certificates.Find(Security.Cryptography.X509Certificates.X509FindType.FindBySubjectName, CertName, False)(0)
    End Function

    ''' <summary>A PDF with one page per text, each at (200, 300).</summary>
    Public Function Pdf(ParamArray p_Pages As String()) As String
        Dim builder As New PdfDocumentBuilder()
        Dim font = builder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica)
        For Each pageText In p_Pages
            ' PDF coordinates start at the bottom left of the page, so each text lies 300 points
            ' up and 200 across, in 12-point Helvetica.
            builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4).AddText(pageText, 12, New UglyToad.PdfPig.Core.PdfPoint(200, 300), font)
        Next
        ' Each call writes a new file under a GUID name in the temp folder.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        IO.File.WriteAllBytes(file, builder.Build())
        Return file
    End Function

    ''' <summary>The pages of the signatures that verify, read late-bound through iTextSharp.LGPLv2.Core.</summary>
    Public Function VerifiedSignaturePages(p_File As String) As Integer()
        ' The reader is loaded from the output folder and used late-bound, so its members are
        ' resolved at run time.
        Dim asm = Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iTextSharp.LGPLv2.Core.dll"))
        Dim reader As Object = Activator.CreateInstance(asm.GetType("iTextSharp.text.pdf.PdfReader"), New Object() {p_File})
        Dim fields As Object = reader.AcroFields
        Dim pages As New List(Of Integer)
        For Each name As String In fields.GetSignatureNames()
            ' Only signatures that pass Verify are counted. The first number of the field's
            ' position is its page.
            If fields.VerifySignature(name).Verify() Then pages.Add(CInt(fields.GetFieldPositions(name)(0)))
        Next
        reader.Close()
        Return pages.ToArray()
    End Function
End Module
