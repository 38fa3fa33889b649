// Stand-in for iTextSharp 5's text extraction (not served here): PdfPig reads each page's letters,
// and every text-showing operation is handed to the strategy as one TextRenderInfo.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using UglyToad.PdfPig;
using UglyToad.PdfPig.Content;

namespace iTextSharp.text.pdf.parser
{
    public class Vector
    {
        public const int I1 = 0;
        public const int I2 = 1;
        public const int I3 = 2;

        private readonly float[] vals;

        public Vector(float x, float y, float z)
        {
            vals = new[] { x, y, z };
        }

        public float this[int index] { get { return vals[index]; } }

        public Vector Cross(Matrix by)
        {
            return new Vector(vals[0] + vals[2] * by.E, vals[1] + vals[2] * by.F, vals[2]);
        }

        internal Vector Subtract(Vector v) { return new Vector(vals[0] - v[0], vals[1] - v[1], vals[2] - v[2]); }

        internal float Dot(Vector v) { return vals[0] * v[0] + vals[1] * v[1] + vals[2] * v[2]; }

        internal float Length { get { return (float)Math.Sqrt(Dot(this)); } }
    }

    /// <summary>A translation by (e, f).</summary>
    public class Matrix
    {
        /// <summary>
        /// Only a translation is held here, where iText's Matrix keeps the full affine transform,
        /// so Cross can only shift a point by z times (E, F).
        /// </summary>
        internal readonly float E, F;

        public Matrix(float tx, float ty)
        {
            E = tx;
            F = ty;
        }
    }

    public class LineSegment
    {
        private readonly Vector start;
        private readonly Vector end;

        public LineSegment(Vector start, Vector end)
        {
            this.start = start;
            this.end = end;
        }

        public Vector GetStartPoint() { return start; }

        public Vector GetEndPoint() { return end; }

        public LineSegment TransformBy(Matrix m) { return new LineSegment(start.Cross(m), end.Cross(m)); }
    }

    public class TextRenderInfo
    {
        private readonly IList<Letter> letters;

        internal TextRenderInfo(IList<Letter> letters)
        {
            this.letters = letters;
        }

        public string GetText() { return string.Concat(letters.Select(l => l.Value)); }

        public LineSegment GetBaseline()
        {
            return Line(letters[0].StartBaseLine.X, letters[0].StartBaseLine.Y, letters[letters.Count - 1].EndBaseLine.X, letters[letters.Count - 1].EndBaseLine.Y);
        }

        public LineSegment GetAscentLine()
        {
            // The top of the tallest letter's bounding box is used here, whereas iText takes the
            // ascent from the font's metrics, so a run without tall letters gives a lower line.
            double top = letters.Max(l => l.BoundingBox.Top);
            return Line(letters[0].StartBaseLine.X, top, letters[letters.Count - 1].EndBaseLine.X, top);
        }

        // PdfPig places each letter with its rise already applied.
        public float GetRise() { return 0; }

        internal float GetSingleSpaceWidth()
        {
            var space = letters.FirstOrDefault(l => l.Value == " ");
            // If the run has no space letter, the width is a quarter of the first letter's point
            // size, so 12-point text gives 3. iText instead takes the space glyph's width from the
            // font.
            return (float)(space != null ? space.Width : letters[0].PointSize / 4);
        }

        private static LineSegment Line(double x1, double y1, double x2, double y2)
        {
            return new LineSegment(new Vector((float)x1, (float)y1, 1), new Vector((float)x2, (float)y2, 1));
        }
    }

    public static class PdfTextExtractor
    {
        public static string GetTextFromPage(PdfReader reader, int pageNumber, LocationTextExtractionStrategy strategy)
        {
            using (var document = PdfDocument.Open(reader.Content))
            {
                // The document is opened again from the reader's bytes on every call rather than
                // read through the reader.
                foreach (var operation in document.GetPage(pageNumber).Letters.GroupBy(l => l.TextSequence))
                {
                    strategy.RenderText(new TextRenderInfo(operation.ToList()));
                }
            }
            return strategy.GetResultantText();
        }
    }

    public class LocationTextExtractionStrategy
    {
        public interface ITextChunkLocation : IComparable<ITextChunkLocation>
        {
            Vector StartLocation { get; }
            Vector EndLocation { get; }
            float CharSpaceWidth { get; }
            bool SameLine(ITextChunkLocation other);
            float DistanceFromEndOf(ITextChunkLocation other);
        }

        public interface ITextChunkLocationStrategy
        {
            ITextChunkLocation CreateLocation(TextRenderInfo renderInfo, LineSegment baseline);
        }

        public interface ITextChunkFilter
        {
            bool Accept(TextChunk textChunk);
        }

        public class TextChunkLocationStrategyDefaultImp : ITextChunkLocationStrategy
        {
            public ITextChunkLocation CreateLocation(TextRenderInfo renderInfo, LineSegment baseline)
            {
                return new TextChunkLocationDefaultImp(baseline.GetStartPoint(), baseline.GetEndPoint(), renderInfo.GetSingleSpaceWidth());
            }
        }

        /// <summary>
        /// A chunk's place: the direction of its baseline, its distance across that direction
        /// (which line) and along it (where on the line).
        /// </summary>
        private sealed class TextChunkLocationDefaultImp : ITextChunkLocation
        {
            private readonly int orientation;
            private readonly int perpendicular;
            private readonly float parallelStart;
            private readonly float parallelEnd;
            private readonly Vector direction;

            public TextChunkLocationDefaultImp(Vector start, Vector end, float charSpaceWidth)
            {
                StartLocation = start;
                EndLocation = end;
                CharSpaceWidth = charSpaceWidth;
                var d = end.Subtract(start);
                if (d.Length == 0) d = new Vector(1, 0, 0);
                direction = new Vector(d[0] / d.Length, d[1] / d.Length, 0);
                orientation = (int)(Math.Atan2(direction[1], direction[0]) * 1000);
                // Distance of the baseline from the origin, measured to the left of its direction:
                // lines higher on the page come first.
                perpendicular = (int)Math.Round(start[0] * direction[1] - start[1] * direction[0]);
                parallelStart = direction.Dot(start);
                parallelEnd = direction.Dot(end);
            }

            public Vector StartLocation { get; private set; }
            public Vector EndLocation { get; private set; }
            public float CharSpaceWidth { get; private set; }

            public bool SameLine(ITextChunkLocation other)
            {
                var o = (TextChunkLocationDefaultImp)other;
                return orientation == o.orientation && perpendicular == o.perpendicular;
            }

            public float DistanceFromEndOf(ITextChunkLocation other)
            {
                return parallelStart - ((TextChunkLocationDefaultImp)other).parallelEnd;
            }

            public int CompareTo(ITextChunkLocation other)
            {
                var o = (TextChunkLocationDefaultImp)other;
                if (orientation != o.orientation) return orientation.CompareTo(o.orientation);
                if (perpendicular != o.perpendicular) return perpendicular.CompareTo(o.perpendicular);
                return parallelStart.CompareTo(o.parallelStart);
            }
        }

        public class TextChunk : IComparable<TextChunk>
        {
            public TextChunk(string text, ITextChunkLocation location)
            {
                Text = text;
                Location = location;
            }

            public string Text { get; private set; }

            public ITextChunkLocation Location { get; private set; }

            public bool SameLine(TextChunk lastChunk) { return Location.SameLine(lastChunk.Location); }

            public int CompareTo(TextChunk other) { return Location.CompareTo(other.Location); }
        }

        private readonly List<TextChunk> chunks = new List<TextChunk>();
        private readonly ITextChunkLocationStrategy locationStrategy = new TextChunkLocationStrategyDefaultImp();

        public virtual void RenderText(TextRenderInfo renderInfo)
        {
            chunks.Add(new TextChunk(renderInfo.GetText(), locationStrategy.CreateLocation(renderInfo, renderInfo.GetBaseline())));
        }

        /// <summary>
        /// A gap wider than half a space, or an overlap of more than a space, separates two words.
        /// </summary>
        protected bool IsChunkAtWordBoundary(TextChunk chunk, TextChunk previousChunk)
        {
            float dist = chunk.Location.DistanceFromEndOf(previousChunk.Location);
            return dist < -chunk.Location.CharSpaceWidth || dist > chunk.Location.CharSpaceWidth / 2.0f;
        }

        public virtual string GetResultantText()
        {
            var sorted = new List<TextChunk>(chunks);
            sorted.Sort();
            var sb = new StringBuilder();
            TextChunk last = null;
            foreach (var chunk in sorted)
            {
                if (last != null)
                {
                    if (!chunk.SameLine(last))
                        sb.Append('\n');
                    else if (IsChunkAtWordBoundary(chunk, last) && !chunk.Text.StartsWith(" ") && !last.Text.EndsWith(" "))
                        sb.Append(' ');
                }
                sb.Append(chunk.Text);
                last = chunk;
            }
            return sb.ToString();
        }
    }
}
