/*
 * Exercises WSign and LocationTextExtractionStrategyWithPosition against PDFs that TestFiles
 * builds at run time. SignThis is checked end to end. A certificate is put in the user store, a
 * page is signed next to a text, and the result is reopened to read the signature's page,
 * verification, reason, location and rectangle. GetBox is checked on its own for portrait and
 * landscape pages and for a text that is not there. The extraction strategy is checked on a page
 * built inline.
 */
using System.IO;
using System.Linq;
using iTextSharp.text.pdf;
using iTextSharp.text.pdf.parser;
using Xunit;

namespace cyvoDex.Tests
{
    public class PdfUtilTests
    {
        /// <summary>
        /// Turns a rectangle into left, bottom, right, top, the same order as the expected arrays.
        /// </summary>
        private static float[] Corners(iTextSharp.text.Rectangle r)
        {
            return new[] { r.Left, r.Bottom, r.Left + r.Width, r.Bottom + r.Height };
        }

        [Fact]
        public void SignThisSignsTheLastPageNextToTheTextAndTheSignatureVerifies()
        {
            var cert = TestFiles.Certificate();
            string src = TestFiles.Pdf("page one", "Signatory");
            string dest = src + ".signed.pdf";
            // Approved and Delhi are the reason and location that are read back from the signed
            // file below.
            var res = new WSign(src, "Signatory", Path.GetTempPath(), dest).SignThis(cert.SerialNumber, "1234", "Anywhere", 0, "Approved", "Delhi");
            Assert.True(res.Result, res.Error_Detail);
            var sig = TestFiles.Signatures(dest).Single();
            Assert.Equal(2, sig.Item1);
            Assert.True(sig.Item2);
            Assert.Equal("Approved", sig.Item3);
            Assert.Equal("Delhi", sig.Item4);
            // Box puts the page number first. The 2 means the signature sits on the second and
            // last page, and its rectangle equals the one GetBox gives for the text on a portrait
            // page.
            Assert.Equal(new float[] { 2, 239, 382, 274, 387 }, TestFiles.Box(dest));
        }

        [Fact]
        public void SignThisAnswersWhyItFails()
        {
            string src = TestFiles.Pdf("Signatory");
            // A serial that no store certificate has fails with this fixed message.
            var res = new WSign(src, "Signatory", Path.GetTempPath(), src + ".out.pdf").SignThis("00DEAD", "1234", "Anywhere", 0, "", "");
            Assert.False(res.Result);
            Assert.Equal("Unable to Fetch Detail", res.Error_Detail);

            // A null PIN with a real serial also fails; the test asks only for a non-empty error,
            // not its wording.
            res = new WSign(src, "Signatory", Path.GetTempPath(), src + ".out.pdf").SignThis(TestFiles.Certificate().SerialNumber, null, "Anywhere", 0, "", "");
            Assert.False(res.Result);
            Assert.False(string.IsNullOrEmpty(res.Error_Detail));
        }

        [Fact]
        public void GetBoxPlacesTheBoxByOrientationAndLeadingSpaces()
        {
            // Four pages: plain, with leading spaces, landscape, and landscape with leading
            // spaces. The last argument of GetBox picks the page, counting from 1.
            string pdf = TestFiles.Pdf("Signatory", "   Signatory", "L:Signatory", "L:   Signatory");
            // GetBox is given the file path directly, so the constructor arguments can be empty
            // here.
            var sign = new WSign(pdf, "", "", "");
            Assert.Equal(new float[] { 239, 382, 274, 387 }, Corners(sign.GetBox("Signatory", pdf, 1)));
            // The PDF builder writes "   Signatory" as " ", " ", " Signatory": the match then has
            // one leading space (5) and starts two spaces (2 x 3.336) to the right of 200.
            Assert.Equal(new float[] { 248, 382, 283, 387 }, Corners(sign.GetBox("Signatory", pdf, 2)));
            // A landscape page gives a different rectangle for text drawn at the same point.
            Assert.Equal(new float[] { 241, 335, 276, 340 }, Corners(sign.GetBox("Signatory", pdf, 3)));
            // Here the box is 70 wide (316 - 246) instead of 35 as on the other pages.
            Assert.Equal(new float[] { 246, 335, 316, 340 }, Corners(sign.GetBox("Signatory", pdf, 4)));
            // A prefix of the text gives the same rectangle as the whole word.
            Assert.Equal(new float[] { 239, 382, 274, 387 }, Corners(sign.GetBox("Sign", pdf, 1)));
            // A text that is not on the page, and an empty text, both fall back to the same fixed
            // rectangle instead of failing.
            Assert.Equal(new float[] { 100, 120, 150, 155 }, Corners(sign.GetBox("Absent", pdf, 1)));
            Assert.Equal(new float[] { 100, 120, 150, 155 }, Corners(sign.GetBox("", pdf, 1)));
        }

        [Fact]
        public void GetSignatureNamesTheStoreCertificates()
        {
            TestFiles.Certificate();
            // Certificate is called for its effect of putting the test certificate in the store;
            // GetSignature needs no file.
            Assert.Contains(TestFiles.CertName, new WSign("", "", "", "").GetSignature());
        }

        [Fact]
        public void PositionStrategyGivesOneEntryPerLine()
        {
            // Three texts: two on one baseline at y 500 and one lower at y 200.
            var builder = new UglyToad.PdfPig.Writer.PdfDocumentBuilder();
            var font = builder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica);
            var page = builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4);
            page.AddText("Total", 12, new UglyToad.PdfPig.Core.PdfPoint(100, 500), font);
            page.AddText("Amount", 12, new UglyToad.PdfPig.Core.PdfPoint(150, 500), font);
            page.AddText("Signature", 12, new UglyToad.PdfPig.Core.PdfPoint(80, 200), font);
            string path = Path.GetTempFileName();
            File.WriteAllBytes(path, builder.Build());

            var strategy = new LocationTextExtractionStrategyWithPosition();
            PdfTextExtractor.GetTextFromPage(new PdfReader(path), 1, strategy);
            var lines = strategy.GetLocations();
            // Pieces on the same baseline are joined with a space into one entry whose X is the
            // first piece's. Entries run from the top of the page down.
            Assert.Equal(2, lines.Count);
            Assert.Equal("Total Amount", lines[0].Text);
            // The last argument is the number of decimal places compared.
            Assert.Equal(100f, lines[0].X, 1);
            Assert.Equal(500f, lines[0].Y, 1);
            Assert.Equal("Signature", lines[1].Text);
            Assert.Equal(80f, lines[1].X, 1);
            Assert.Equal(200f, lines[1].Y, 1);
        }
    }
}
