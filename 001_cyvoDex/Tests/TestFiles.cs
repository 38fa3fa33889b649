/*
 * Builds the inputs the tests need and reads their results back. Certificate runs a shell script
 * that puts a certificate named CertName into the current user's store, then returns it. Pdf
 * writes a fresh PDF into the temp folder. Signatures and Box reopen a signed file with the
 * iTextSharp reached through the lgpl alias and read its signature fields.
 */
extern alias lgpl;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.Fonts.Standard14Fonts;
using UglyToad.PdfPig.Writer;

namespace cyvoDex.Tests
{
    /// <summary>Certificates and PDFs that the tests make when they run.</summary>
    public static class TestFiles
    {
        public const string CertName = "cyvoDex Test Signer";
        public const string Serial = "5A1B2C3D";

        public static X509Certificate2 Certificate()
        {
            // The script runs from the test output folder with the subject name and serial. Only
            // its exit is awaited; its exit code is not read.
            var p = Process.Start(new ProcessStartInfo("bash", "make-cert.sh \"" + CertName + "\" " + Serial) { UseShellExecute = false, WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory });
            p.WaitForExit();
            var store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            // FindBySubjectName matches part of the subject, and [0] throws if the store holds no
            // match.
            return store.Certificates.Find(X509FindType.FindBySubjectName, CertName, false)[0];
        }

        /// <summary>A PDF with one page per entry: its text at (200, 300), landscape where asked.</summary>
        public static string Pdf(params string[] pages)
        {
            var builder = new PdfDocumentBuilder();
            var font = builder.AddStandard14Font(Standard14Font.Helvetica);
            foreach (var text in pages)
            {
                bool landscape = text.StartsWith("L:");
                // The second argument means portrait, so an L: prefix gives a landscape A4 page,
                // and the prefix itself is not drawn.
                var page = builder.AddPage(PageSize.A4, !landscape);
                page.AddText(landscape ? text.Substring(2) : text, 12, new PdfPoint(200, 300), font);
            }
            // A GUID name gives each call its own file; the files are not deleted.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pdf");
            File.WriteAllBytes(path, builder.Build());
            return path;
        }

        /// <summary>Each signature's page, and whether it verifies, with its reason and location.</summary>
        public static List<Tuple<int, bool, string, string>> Signatures(string path)
        {
            var reader = new lgpl::iTextSharp.text.pdf.PdfReader(path);
            var fields = reader.AcroFields;
            var result = fields.GetSignatureNames().Select(n =>
            {
                var pk = fields.VerifySignature(n);
                // The first value of a field's positions is its page number, which the list is
                // then sorted by.
                return Tuple.Create((int)fields.GetFieldPositions(n)[0], pk.Verify(), pk.Reason, pk.Location);
            }).OrderBy(t => t.Item1).ToList();
            reader.Close();
            return result;
        }

        public static float[] Box(string path)
        {
            var reader = new lgpl::iTextSharp.text.pdf.PdfReader(path);
            var fields = reader.AcroFields;
            // The array holds the page, then the left, bottom, right and top of the first
            // signature field.
            var box = fields.GetFieldPositions(fields.GetSignatureNames()[0]);
            reader.Close();
            return box;
        }
    }
}
