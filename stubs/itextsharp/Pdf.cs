// Stand-in for iTextSharp 5 (not served here): the PDF reading, stamping and signing members that
// this project calls, in iText 5's namespaces, handed on to iTextSharp.LGPLv2.Core.
extern alias lgpl;
using System;
using System.IO;

namespace iTextSharp.text
{
    public class Rectangle
    {
        public Rectangle(float llx, float lly, float urx, float ury)
        {
            Left = llx; Bottom = lly; Right = urx; Top = ury;
        }

        public float Left { get; private set; }
        public float Bottom { get; private set; }
        public float Right { get; private set; }
        public float Top { get; private set; }
        public float Width { get { return Right - Left; } }
        public float Height { get { return Top - Bottom; } }
    }
}

namespace iTextSharp.text.pdf
{
    using iTextSharp.text;

    public class PdfReader : IDisposable
    {
        internal readonly byte[] Content;
        internal readonly lgpl::iTextSharp.text.pdf.PdfReader Inner;

        public PdfReader(string filename)
        {
            // The whole file is read into memory here so that PdfPig can reopen the same bytes for
            // text extraction.
            Content = File.ReadAllBytes(filename);
            Inner = new lgpl::iTextSharp.text.pdf.PdfReader(Content);
        }

        public int NumberOfPages { get { return Inner.NumberOfPages; } }

        public Rectangle GetPageSize(int index)
        {
            var r = Inner.GetPageSize(index);
            return new Rectangle(r.Left, r.Bottom, r.Right, r.Top);
        }

        public void Close() { Inner.Close(); }

        public void Dispose() { Inner.Dispose(); }
    }

    public class PdfStamper : IDisposable
    {
        private readonly lgpl::iTextSharp.text.pdf.PdfStamper inner;

        private PdfStamper(lgpl::iTextSharp.text.pdf.PdfStamper stamper)
        {
            inner = stamper;
            SignatureAppearance = new PdfSignatureAppearance(stamper.SignatureAppearance);
        }

        public static PdfStamper CreateSignature(PdfReader reader, Stream os, char pdfVersion, string tempFile, bool append)
        {
            return new PdfStamper(lgpl::iTextSharp.text.pdf.PdfStamper.CreateSignature(reader.Inner, os, pdfVersion, tempFile, append));
        }

        public PdfSignatureAppearance SignatureAppearance { get; private set; }

        public void Close() { inner.Close(); }

        public void Dispose() { Close(); }
    }

    public class PdfSignatureAppearance
    {
        public enum RenderingModes { DESCRIPTION }

        internal readonly lgpl::iTextSharp.text.pdf.PdfSignatureAppearance Inner;

        internal PdfSignatureAppearance(lgpl::iTextSharp.text.pdf.PdfSignatureAppearance inner)
        {
            Inner = inner;
        }

        public RenderingModes RenderingMode
        {
            // The assigned value is ignored and description mode is always set. The enum here has
            // only DESCRIPTION, where iText's also has NAME_AND_DESCRIPTION,
            // GRAPHIC_AND_DESCRIPTION and GRAPHIC.
            set { Inner.Render = lgpl::iTextSharp.text.pdf.PdfSignatureAppearance.SignatureRender.Description; }
        }

        public bool Acro6Layers { set { Inner.Acro6Layers = value; } }

        public string Reason { set { Inner.Reason = value; } }

        public string Location { set { Inner.Location = value; } }

        public void SetVisibleSignature(Rectangle pageRect, int page, string fieldName)
        {
            Inner.SetVisibleSignature(new lgpl::iTextSharp.text.Rectangle(pageRect.Left, pageRect.Bottom, pageRect.Right, pageRect.Top), page, fieldName);
        }
    }
}
