// Stand-in for iTextSharp 5's signing classes (not served here), handed on to
// iTextSharp.LGPLv2.Core.
extern alias lgpl;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;

namespace iTextSharp.text.pdf.security
{
    public enum CryptoStandard { CMS }

    public interface IExternalSignature
    {
        string GetHashAlgorithm();
        string GetEncryptionAlgorithm();
        byte[] Sign(byte[] message);
    }

    public class X509Certificate2Signature : IExternalSignature
    {
        private readonly lgpl::iTextSharp.text.pdf.security.X509Certificate2Signature inner;

        public X509Certificate2Signature(X509Certificate2 certificate, string hashAlgorithm)
        {
            inner = new lgpl::iTextSharp.text.pdf.security.X509Certificate2Signature(certificate, hashAlgorithm);
        }

        public string GetHashAlgorithm() { return inner.GetHashAlgorithm(); }

        public string GetEncryptionAlgorithm() { return inner.GetEncryptionAlgorithm(); }

        public byte[] Sign(byte[] message) { return inner.Sign(message); }
    }

    public static class MakeSignature
    {
        private sealed class Signer : lgpl::iTextSharp.text.pdf.security.IExternalSignature
        {
            private readonly IExternalSignature signature;
            public Signer(IExternalSignature signature) { this.signature = signature; }
            public string GetHashAlgorithm() { return signature.GetHashAlgorithm(); }
            public string GetEncryptionAlgorithm() { return signature.GetEncryptionAlgorithm(); }
            public byte[] Sign(byte[] message) { return signature.Sign(message); }
        }

        // No CRL, OCSP or timestamp client is handed on: callers pass none.
        public static void SignDetached(PdfSignatureAppearance sap, IExternalSignature externalSignature, ICollection<Org.BouncyCastle.X509.X509Certificate> chain, object crlList, object ocspClient, object tsaClient, int estimatedSize, CryptoStandard sigtype)
        {
            // sigtype is ignored as well and CMS is always used. This enum has only CMS, where
            // iText's also has CADES.
            lgpl::iTextSharp.text.pdf.security.MakeSignature.SignDetached(sap.Inner, new Signer(externalSignature), chain, null, null, null, estimatedSize, lgpl::iTextSharp.text.pdf.security.CryptoStandard.Cms);
        }
    }
}
