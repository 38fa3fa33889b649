''' <summary>
''' Digital signatures of vendor BUSY: the certificates of the user's store that have a private key,
''' their PIN check, and signing a PDF in place.
''' </summary>
Module BusyDSC
    Private Function CertificatesWithKey() As List(Of X509Certificate2)
        Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadOnly)
        CertificatesWithKey = store.Certificates.Cast(Of X509Certificate2)().Where(Function(c) c.HasPrivateKey).ToList()
        store.Close()
    End Function

    Private Function FindCertificate(p_Match As Func(Of X509Certificate2, Boolean)) As X509Certificate2
        FindCertificate = CertificatesWithKey().FirstOrDefault(p_Match)
    End Function

    Private Function DSCName(p_Cert As X509Certificate2) As String
        DSCName = p_Cert.GetNameInfo(X509NameType.SimpleName, False)
    End Function

    Public Function LoadCertificatesFromBUSY() As String
        Dim ColName As New Collection
        Dim ColSrNo As New Collection
        For Each cert As X509Certificate2 In CertificatesWithKey()
            ColName.Add(DSCName(cert))
            ColSrNo.Add(cert.SerialNumber)
        Next

        LoadCertificatesFromBUSY = New BusyLib().MakeCertificateXMLStr(ColName, ColSrNo)
    End Function

    ''' <summary>
    ''' Opening the certificate's key container with the PIN is the PIN check: it throws when the
    ''' key does not open.
    ''' </summary>
    Private Sub OpenKey(p_Cert As X509Certificate2, p_PIN As String)
        Dim key As RSACryptoServiceProvider = p_Cert.PrivateKey
        Dim pin As New SecureString
        For Each ch As Char In p_PIN
            pin.AppendChar(ch)
        Next
        Dim csp As New CspParameters(key.CspKeyContainerInfo.ProviderType, key.CspKeyContainerInfo.ProviderName, key.CspKeyContainerInfo.KeyContainerName, New CryptoKeySecurity(), pin)
        Dim opened As New RSACryptoServiceProvider(csp)
    End Sub

    Public Function CheckBUSY_DSC_PIN(p_DSCSrNo As String, p_DSCPin As String, ByRef p_ErrMsg As String) As Boolean
        Try
            Dim cert As X509Certificate2 = FindCertificate(Function(c) c.SerialNumber = p_DSCSrNo)
            If cert Is Nothing Then
                p_ErrMsg = "DSC with serial no. " & p_DSCSrNo & " not found."
                Return False
            End If
            OpenKey(cert, p_DSCPin)
            Return True
        Catch ex As Exception
            p_ErrMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Collects where a text is drawn: the end of its baseline, the first time it is found.
    ''' </summary>
    Private Class TextFinder
        Inherits LocationTextExtractionStrategy

        Private ReadOnly m_Text As String
        Public Found As Vector

        Public Sub New(p_Text As String)
            m_Text = p_Text
        End Sub

        Public Overrides Sub RenderText(renderInfo As TextRenderInfo)
            If Found Is Nothing AndAlso m_Text <> "" AndAlso renderInfo.GetText().Contains(m_Text) Then
                Found = renderInfo.GetBaseline().GetEndPoint()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Signs p_FileName in place. The visible signature stands to the right of the first p_SignText
    ''' found, on its page; without it, at the bottom left of the last page.
    ''' </summary>
    Public Function SignPDFwithBUSY(p_FileName As String, p_SignText As String, p_DSCName As String, p_PIN As String, ByRef p_ErrMsg As String) As Boolean
        Try
            Dim cert As X509Certificate2 = FindCertificate(Function(c) DSCName(c) = p_DSCName)
            If cert Is Nothing Then
                p_ErrMsg = "DSC " & p_DSCName & " not found."
                Return False
            End If
            OpenKey(cert, p_PIN)

            Dim chain = {New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(cert.RawData)}
            Dim signed As New MemoryStream
            Using reader As New PdfReader(p_FileName)
                Dim page As Integer = reader.NumberOfPages
                Dim box As New iTextSharp.text.Rectangle(36, 36, 186, 86)
                For i As Integer = 1 To reader.NumberOfPages
                    Dim finder As New TextFinder(p_SignText)
                    PdfTextExtractor.GetTextFromPage(reader, i, finder)
                    If finder.Found IsNot Nothing Then
                        page = i
                        box = New iTextSharp.text.Rectangle(finder.Found(Vector.I1) + 10, finder.Found(Vector.I2) - 10, finder.Found(Vector.I1) + 160, finder.Found(Vector.I2) + 40)
                        Exit For
                    End If
                Next

                Dim stamper As PdfStamper = PdfStamper.CreateSignature(reader, signed, ControlChars.NullChar, Nothing, True)
                stamper.SignatureAppearance.SetVisibleSignature(box, page, Nothing)
                MakeSignature.SignDetached(stamper.SignatureAppearance, New X509Certificate2Signature(cert, "SHA-256"), chain, Nothing, Nothing, Nothing, 0, CryptoStandard.CMS)
            End Using
            File.WriteAllBytes(p_FileName, signed.ToArray())
            Return True
        Catch ex As Exception
            p_ErrMsg = ex.Message
            Return False
        End Try
    End Function
End Module
