' Stand-in for another vendor's signing SDK (docSigner.dll, class DocSigner.Signature), which can't
' be had here: it lists the names of the user's store certificates, checks that a named one is
' there with its key, and signs a PDF in place with it. There is no dongle here.
Public Class Signature
    Private Function Find(p_Name As String) As X509Certificate2
        Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadOnly)
        Find = store.Certificates.Cast(Of X509Certificate2)().FirstOrDefault(Function(c) c.HasPrivateKey AndAlso c.GetNameInfo(X509NameType.SimpleName, False) = p_Name)
        store.Close()
    End Function

    Public Function GetSignatures() As String()
        Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadOnly)
        GetSignatures = store.Certificates.Cast(Of X509Certificate2)().Select(Function(c) c.GetNameInfo(X509NameType.SimpleName, False)).ToArray()
        store.Close()
    End Function

    Public Function VerifyPIN(p_PIN As String, p_Name As String, ByRef p_Err As String) As Boolean
        If Find(p_Name) Is Nothing Then
            p_Err = "Certificate " & p_Name & " with its private key not found."
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Signs p_File in place, with p_SignText as the reason; a visible signature stands at the bottom
    ''' left of the last page.
    ''' </summary>
    Public Function SignDocument(p_File As String, p_SignText As String, p_Name As String, p_PIN As String, p_Visible As Boolean, p_DongleSrNo As String, ByRef p_Err As String) As Boolean
        Try
            Dim cert As X509Certificate2 = Find(p_Name)
            If cert Is Nothing Then
                p_Err = "Certificate " & p_Name & " with its private key not found."
                Return False
            End If
            Dim signed As New MemoryStream
            Using reader As New PdfReader(p_File)
                Dim appearance = PdfStamper.CreateSignature(reader, signed, ControlChars.NullChar, Nothing, True).SignatureAppearance
                appearance.Reason = p_SignText
                If p_Visible Then appearance.SetVisibleSignature(New iTextSharp.text.Rectangle(36, 36, 186, 86), reader.NumberOfPages, Nothing)
                MakeSignature.SignDetached(appearance, New X509Certificate2Signature(cert, "SHA-256"), {New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(cert.RawData)}, Nothing, Nothing, Nothing, 0, CryptoStandard.CMS)
            End Using
            File.WriteAllBytes(p_File, signed.ToArray())
            Return True
        Catch ex As Exception
            p_Err = ex.Message
            Return False
        End Try
    End Function
End Class
