using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;

using iTextSharp;
using iTextSharp.text;
using iTextSharp.text.pdf;
using iTextSharp.text.pdf.parser;
using iTextSharp.text.pdf.security;

using Org.BouncyCastle.X509;
using System.Security.Cryptography;
using System.Security;
using System.Security.AccessControl;

using AssemblyAttributes;


namespace cyvoDex
{
    public class LocationTextExtractionStrategyWithPosition : LocationTextExtractionStrategy
    {
        private readonly LocationTextExtractionStrategy.ITextChunkLocationStrategy tclStrat;

        public LocationTextExtractionStrategyWithPosition()
            : this(new LocationTextExtractionStrategy.TextChunkLocationStrategyDefaultImp())
        {
        }

        private readonly List<LocationTextExtractionStrategy.TextChunk> locationalResult = new List<LocationTextExtractionStrategy.TextChunk>();

        public LocationTextExtractionStrategyWithPosition(LocationTextExtractionStrategy.ITextChunkLocationStrategy strat)
        {
            tclStrat = strat;
        }

        /// <summary>
        /// Returns true if the specified string starts with a line break
        /// </summary>
        /// <param name="str1">String to check</param>
        /// <returns></returns>
        private bool StringStartsWithLineBreak(string str1)
        {
            // An empty string returns false instead of indexing position 0.
            return str1.Length > 0 && str1[0] == '\n';
        }

        /// <summary>
        /// Returns true if the specified string ends with a line break
        /// </summary>
        /// <param name="str1">String to check</param>
        /// <returns></returns>
        private bool StringEndsWithLineBreak(string str1)
        {
            return str1.Length > 0 && str1[str1.Length - 1] == '\n';
        }

        /// <summary>
        /// Gets a subset of the given chunks.  
        /// </summary>
        /// <param name="chunks"></param>
        /// <returns></returns>
        private List<LocationTextExtractionStrategy.TextChunk> GetChunks(List<LocationTextExtractionStrategy.TextChunk> chunks, LocationTextExtractionStrategy.ITextChunkFilter chunkFilter)
        {
            if (chunkFilter == null)
                return chunks;

            List<LocationTextExtractionStrategy.TextChunk> filtered = new List<LocationTextExtractionStrategy.TextChunk>();
            foreach (LocationTextExtractionStrategy.TextChunk textChunk in chunks)
            {
                if (chunkFilter.Accept(textChunk))
                {
                    filtered.Add(textChunk);
                }
            }

            return filtered;
        }


        public override void RenderText(TextRenderInfo renderInfo)
        {
            LineSegment baseline = renderInfo.GetBaseline();
            // A rise (superscript or subscript) is removed so that the chunk's location matches
            // the line it sits on.
            if (renderInfo.GetRise() != 0)
            {
                // remove the rise from the baseline matrix
                Matrix riseOffsetTransform = new Matrix(0, -renderInfo.GetRise());
                baseline = baseline.TransformBy(riseOffsetTransform);
            }

            LocationTextExtractionStrategy.TextChunk tc = new LocationTextExtractionStrategy.TextChunk(renderInfo.GetText(), tclStrat.CreateLocation(renderInfo, baseline));
            locationalResult.Add(tc);
        }

        /// <summary>
        /// This extracts the text locations inside the given parameters
        /// </summary>
        public IList<TextLocation> GetLocations()
        {
            // With a null filter, the same list instance is returned, so the sort below reorders
            // locationalResult itself.
            List<iTextSharp.text.pdf.parser.LocationTextExtractionStrategy.TextChunk> textChunks = GetChunks(locationalResult, null);

            //Getting the chunks from the whole page, it will be used to multiple string search
            textChunks.Sort();

            LocationTextExtractionStrategy.TextChunk lastChunk = null;

            List<TextLocation> resultSet = new List<TextLocation>();

            foreach (LocationTextExtractionStrategy.TextChunk chunk in textChunks)
            {
                if (lastChunk == null)
                {
                    // Each line's TextLocation keeps the X and Y of its first chunk, and later
                    // chunks on the same line only extend Text.
                    resultSet.Add(new TextLocation() { Text = chunk.Text,
                        X = chunk.Location.StartLocation[Vector.I1],
                        Y = chunk.Location.StartLocation[Vector.I2] });
                }
                else if (chunk.SameLine(lastChunk))
                {

                    //we only want to add these chucks if they are on the same line as the previous chunk

                    string s = "";

                    if (this.IsChunkAtWordBoundary(chunk, lastChunk))
                    {
                        // A space is added at a word gap only when neither side of the join
                        // already has a line break there.
                        if (!StringStartsWithLineBreak(chunk.Text) && !StringEndsWithLineBreak(lastChunk.Text))
                        {
                            s += " ";
                        }

                    }

                    s += chunk.Text;

                    TextLocation tempTextLocation = resultSet[resultSet.Count - 1];

                    tempTextLocation.Text = tempTextLocation.Text + s;
                }
                else
                {
                    resultSet.Add(new TextLocation() { Text = chunk.Text,
                        X = chunk.Location.StartLocation[Vector.I1],
                        Y = chunk.Location.StartLocation[Vector.I2] });
                }
                lastChunk = chunk;
            }
            return resultSet;
        }

    }

    /// <summary>
    /// Holds a text found on a pdf page with its location
    /// </summary>
    public class TextLocation
    {
        private float _x;
        private float _y;
        private string _text;

        public TextLocation()
        {
        }

        public float X
        {
            get { return _x; }
            set { _x = value; }
        }

        public float Y
        {
            get { return _y; }
            set { _y = value; }
        }

        public string Text
        {
            get { return _text; }
            set { _text = value; }
        }
    }

}



namespace AssemblyAttributes
{
    internal sealed class LookupCaches
    {
        private static readonly Hashtable pdfFilesStates = new Hashtable();
        private static readonly Hashtable pdfPageSize = new Hashtable();
    }

    internal sealed class PositionedText
    {
        /// <summary>
        /// Holds Text Location
        /// </summary>
        public Rectangle Bounds;

        /// <summary>
        /// Holds Text
        /// </summary>
        public string Content;

        /// <summary>
        /// Creates an instance of Text Chunk with specified values
        /// </summary>
        /// <param name="detectedTextLocation"></param>
        /// <param name="txt"></param>
        public PositionedText(Rectangle detectedTextLocation, string txt)
        {
            Bounds = detectedTextLocation;
            Content = txt;
        }
    }

    /// <summary>
    /// This internal class collects the text of the pdf page together with its location
    /// </summary>
    internal sealed class PositionCollector : LocationTextExtractionStrategy
    {
        /// <summary>
        /// Holds all the rendered texts with their locations
        /// </summary>
        public List<PositionedText> Chunks;

        /// <summary>
        /// Creates an empty list of chunks
        /// </summary>
        public PositionCollector()
        {
            Chunks = new List<PositionedText>();
        }

        public override void RenderText(TextRenderInfo renderInfo)
        {
            // Calling the base keeps its own text result, so GetTextFromPage still returns page
            // text.
            base.RenderText(renderInfo);
            // The rectangle runs from the baseline start to the ascent line end, so Bottom is the
            // baseline y and Top is the glyph ascent.
            Vector vBaseStart = renderInfo.GetBaseline().GetStartPoint();
            Vector vBaseEnd = renderInfo.GetAscentLine().GetEndPoint();
            Rectangle orientationRectangle = new Rectangle(vBaseStart[Vector.I1], vBaseStart[Vector.I2], vBaseEnd[Vector.I1], vBaseEnd[Vector.I2]);
            Chunks.Add(new PositionedText(orientationRectangle, renderInfo.GetText()));
        }
    }
}



namespace cyvoDex
{
    /// <summary>
    /// This class contains functions to sign PDF Document with the help of signature certificate which is installed in certificate store. Its is also used to extract information from the transfer certificates.
    /// </summary>
    public class WSign
    {
        /// <summary>
        /// Holds source filepath
        /// </summary>
        private string _srcFile;
        /// <summary>
        /// Holds search text
        /// </summary>
        private string _searchText;
        /// <summary>
        /// Holds app file path storage
        /// </summary>
        private string _appPath;
        /// <summary>
        /// Holds destination filepath
        /// </summary>
        private string _desFile;

        /// <summary>
        /// Creates an instace of WSign according to the given values
        /// </summary>
        /// <param name="srcFile"></param>
        /// <param name="searchText"></param>
        /// <param name="appPath"></param>
        /// <param name="DestinationFile"></param>
        public WSign(string srcFile, string searchText, string appPath, string DestinationFile)
        {
            this._searchText = searchText;
            this._srcFile = srcFile;
            this._appPath = appPath;
            this._desFile = DestinationFile;
        }

        private string SearchText
        {
            get { return _searchText; }
            set { _searchText = value; }
        }

        private string appFileStore
        {
            get { return _appPath; }
            set { _appPath = value; }
        }

        private string SourceFile
        {
            get { return _srcFile; }
            set { _srcFile = value; }
        }

        private string DesFile
        {
            get { return _desFile; }
            set { _desFile = value; }
        }

        /// <summary>
        /// Creates file storage with specific directory in specific path
        /// </summary>
        /// <param name="dirPath"></param>
        /// <returns></returns>
        public string CreateDirectory(string dirPath)
        {
            string FilePath = "";

            try
            {
                // The full path is returned even when creating the folder fails.
                FilePath = System.IO.Path.GetFullPath(dirPath) + "temp\\";

                if (!Directory.Exists(FilePath))
                {
                    Directory.CreateDirectory(FilePath);
                }
            }
            catch (Exception ex)
            {
            }

            return FilePath;
        }

        /// <summary>
        /// Deletes temporary file storage with subdirectory and files in specific path
        /// </summary>
        /// <param name="e"></param>
        private void deleteTempFolder(string folder)
        {
            try
            {
                // Only top-level files are deleted. A subfolder makes Directory.Delete throw,
                // which is swallowed.
                string[] filePaths = Directory.GetFiles(System.IO.Path.GetFullPath(folder));

                for (int i = 0; i < filePaths.Length; i++)
                {
                    File.Delete(filePaths[i]);
                }

                Directory.Delete(System.IO.Path.GetFullPath(folder));
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// This method get wrose rectangle location of the text
        /// </summary>
        /// <param name="searchText"></param>
        /// <param name="filePath"></param>
        /// <param name="pageNumber"></param>
        /// <returns></returns>
        public Rectangle GetBox(string searchText, string filePath, int pageNumber)
        {
            if (!string.IsNullOrEmpty(searchText))
            {
                PdfReader reader = null;
                try
                {
                    //for finding text locations in a pdf
                    PositionCollector strategy = new PositionCollector();
                    //Reading pdf
                    reader = new PdfReader(filePath);
                    PdfTextExtractor.GetTextFromPage(reader, pageNumber, strategy);
                    //Getting page size to check landscape or portrait
                    Rectangle pageSize = reader.GetPageSize(pageNumber);
                    int spaceLength = 0;
                    bool found = false;
                    //Getting dynamic width of the space using blank spaces in search string
                    foreach (PositionedText match in strategy.Chunks)
                    {
                        //This block for if text in pdf is equals to search string
                        if (String.Equals(match.Content.Trim(), searchText.Trim()))
                        {
                            found = true;
                            int j = 0;
                            // Each leading space of the raw chunk adds 5, and this is summed over
                            // all matching chunks: "   Sign" gives 15.
                            while (j < match.Content.Length && match.Content[j] == ' ')
                            {
                                spaceLength += 5;
                                j += 1;
                            }
                        }
                    }
                    if (!found)
                    {
                        //This block for if text in pdf start with search string
                        foreach (PositionedText match in strategy.Chunks)
                        {
                            if (match.Content.Trim().StartsWith(searchText.Trim()))
                            {
                                found = true;
                                int j = 0;
                                while (j < match.Content.Length && match.Content[j] == ' ')
                                {
                                    spaceLength += 5;
                                    j += 1;
                                }
                            }
                        }
                    }
                    //This block for if dynamic width of space required
                    IEnumerable<PositionedText> matches = strategy.Chunks.Where(x => x.Content.Contains(searchText));
                    var boxes = matches.Select(u => u.Bounds).ToList();
                    if (boxes != null && boxes.Count > 0)
                    {
                        Rectangle box = boxes.ElementAt(0);
                        float llx = 100.0f;
                        float lly = 120.0f;
                        float urx = 150.0f;
                        float ury = 35.0f;
                        // The third and fourth Rectangle values are the upper-right corner, so the
                        // box is 35 or 70 units wide and 5 high.
                        if (spaceLength > 0)
                        {
                            if (pageSize.Width > pageSize.Height)
                            {
                                // Landscape with spaces, Left 200, spaceLength 5: round(200 + 35.5
                                // + 3.5) = 239, box 239 to 309 across, Bottom+35 to Bottom+40 up.
                                llx = (float)Math.Round(box.Left + 35.5f + (float)(spaceLength * 0.7));
                                lly = box.Bottom + 35.0f;
                                urx = llx + 70.0f;
                                ury = lly + 5.0f;
                                return new Rectangle(llx, lly, urx, ury);
                            }
                            else
                            {
                                llx = (float)Math.Round(box.Left + 36.0f + spaceLength);
                                lly = box.Bottom + 82.0f;
                                urx = llx + 35.0f;
                                ury = lly + 5.0f;
                                return new Rectangle(llx, lly, urx, ury);
                            }
                        }
                        else
                        {
                            if (pageSize.Width > pageSize.Height)
                            {
                                llx = (float)Math.Round(box.Left + 41.0f);
                                lly = box.Bottom + 35.0f;
                                urx = llx + 35.0f;
                                ury = lly + 5.0f;
                            }
                            else
                            {
                                // Portrait with no spaces, Left 200, Bottom 300: box from (239,
                                // 382) to (274, 387).
                                llx = (float)Math.Round(box.Left + 39.0f);
                                lly = box.Bottom + 82.0f;
                                urx = llx + 35.0f;
                                ury = lly + 5.0f;
                            }


                            return new Rectangle(llx, lly, urx, ury);
                        }
                    }
                }
                catch (Exception pdfex)
                {
                }
                finally
                {
                    if (reader != null)
                        reader.Close();
                }
            }
            // This default is returned for empty search text, when no chunk contains the text, or
            // after any read or page error.
            return new iTextSharp.text.Rectangle(100.0f, 120.0f, 150.0f, 155.0f);
        }

        /// <summary>
        /// Converts string to secure string
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        private SecureString getSecureString(string str)
        {
            SecureString _SecString = new SecureString();

            // A null PIN throws here and is caught by SignThis's outer handler.
            Char[] _Data = str.ToCharArray();
            for (int iCnt = 0; iCnt < _Data.Length; iCnt++)
            {
                _SecString.AppendChar(_Data[iCnt]);
            }

            return _SecString;
        }

        /// <summary>
        /// Gets digital signatures from installed certificate store
        /// </summary>
        /// <returns></returns>
        public string[] GetSignature()
        {
            string[] arrResult = null;
            X509Store store = new X509Store("My", StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            X509Certificate2Collection col = store.Certificates;

            try
            {
                int y = 0;

                if (col != null && col.Count > 0)
                {
                    foreach (X509Certificate2 certificate in col)
                    {
                        //Getting subjectname without "cn=" and ", e"
                        Array.Resize(ref arrResult, y + 1);
                        // This keeps the text after the first '=' up to the next ','. "CN=Foo,
                        // E=x" gives "Foo". A subject without '=' throws, and the partial array
                        // gathered so far is returned.
                        arrResult[y] = certificate.SubjectName.Name.Split('=')[1].Split(',')[0];
                        y++;
                    }
                }
            }
            catch (System.Exception ex)
            {

            }

            // This is null when the store is empty.
            return arrResult;
        }

        /// <summary>
        /// Copys existing file to new file
        /// </summary>
        /// <param name="srcFile"></param>
        /// <param name="tempFile"></param>
        public void CopyFile(string srcFile, string tempFile)
        {
            try
            {
                // File.Copy without overwrite throws when the target exists, so an old copy is
                // removed first. Failures are swallowed, and the later PdfReader on the missing
                // copy reports them.
                if (File.Exists(tempFile))
                {
                    File.Delete(tempFile);
                }

                File.Copy(srcFile, tempFile);
            }
            catch (System.Exception ex)
            {
            }


        }

        /// <summary>
        /// Writes log entries to the log files
        /// </summary>
        /// <param name="code"></param>
        /// <param name="isSuccess"></param>
        private void WriteLog(string code, int isSuccess = 0)
        {
            try
            {

                if (!Directory.Exists("C:\\temp\\"))
                {
                    Directory.CreateDirectory("C:\\temp\\");
                }


                // Only calls with isSuccess 0 write here, and they record _appPath, not the code,
                // in a daily file.
                if (isSuccess == 0)
                {
                    string _path = @"c:\temp\" + DateTime.Now.ToString("yyyy-MM-dd") + ".txt";

                    File.AppendAllText(_path, DateTime.Now.ToLongTimeString() + ": " + _appPath + Environment.NewLine);
                }

            }
            catch
            {
            }


            // The code is logged only when e-ZalvoNex.dll sits in _appPath. This part is outside
            // the try, so IO errors reach the caller.
            if (File.Exists(_appPath + "\\e-ZalvoNex.dll"))
            {
                if (!Directory.Exists(_appPath + "\\Log\\"))
                {
                    Directory.CreateDirectory(_appPath + "\\Log\\");
                }

                File.AppendAllText(_appPath + "\\Log\\" + DateTime.Now.ToString("yyyy-MM-dd") + ".txt", DateTime.Now.ToLongTimeString() + ": " + code + Environment.NewLine);
            }

        }

        /// <summary>
        /// Signs pdf file with specified values
        /// </summary>
        /// <param name="SignOn"></param>
        /// <param name="PageNo"></param>
        /// <param name="Reason"></param>
        /// <param name="Location"></param>
        /// <returns></returns>
        public Response SignThis(string SrNo, string PIN, string SignOn, int PageNo, string Reason, string Location)
        {
            Response _res = new Response();
            try
            {
                X509Store x509Store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
                x509Store.Open(OpenFlags.ReadOnly);
                // Calling this inside the try means a logging failure ends signing with its
                // message as the error detail.
                WriteLog("Inside Loop Opening Store", 1);

                // validOnly is false, so expired or untrusted certificates with this serial are
                // also found.
                X509Certificate2Collection filteredCertificates = x509Store.Certificates.Find(X509FindType.FindBySerialNumber, SrNo, false);

                WriteLog("Inside Loop Searching Serial Number" + filteredCertificates.Count.ToString(), 1);
                X509Certificate2 certificate = null;

                if (filteredCertificates.Count == 0)
                {
                    _res.Error_Detail = "Unable to Fetch Detail";
                    _res.OutputFile = "";
                    _res.Result = false;
                    return _res;
                }
                else if (filteredCertificates.Count > 0)
                {
                    X509Certificate2Enumerator certEnum = filteredCertificates.GetEnumerator();
                    // Only the first certificate with the serial is used.
                    certEnum.MoveNext();
                    certificate = certEnum.Current;
                }

                WriteLog("Inside Loop ");
                WriteLog("Inside Loop ");
                SecureString _pass = getSecureString(PIN);
                WriteLog("Inside Loop ");
                // This cast throws when the private key is not a CSP RSA key. The outer catch then
                // returns the exception's message as the error detail.
                RSACryptoServiceProvider _pvtKey = (RSACryptoServiceProvider)certificate.PrivateKey;
                WriteLog("Inside Loop Key");
                // The PIN goes into the key container parameters as the key password. Provider,
                // type and container are taken from the certificate's key so the same container is
                // opened.
                CspParameters _csp = new CspParameters(_pvtKey.CspKeyContainerInfo.ProviderType, _pvtKey.CspKeyContainerInfo.ProviderName, _pvtKey.CspKeyContainerInfo.KeyContainerName, new CryptoKeySecurity(), _pass);
                try
                {
                    WriteLog("Inside Loop Checking PIN");
                    // Opening a provider on that container with the PIN acts as the PIN check. Any
                    // exception here is reported as a PIN problem, whatever its cause.
                    new RSACryptoServiceProvider(_csp);
                    WriteLog("Inside Loop Authorized");
                }
                catch (Exception ex2)
                {
                    _res.Error_Detail = "Problem With PIN";
                    _res.OutputFile = "";
                    _res.Result = false;
                    return _res;
                }

                string signError = "";
                _res.Result = SignPdf(certificate, this.SourceFile, ref signError, SignOn, PageNo, Reason, Location);
                if (!_res.Result)
                {
                    _res.Error_Detail = signError;
                }
            }
            catch (Exception ex)
            {
                _res.Error_Detail = ex.Message;
            }

            return _res;
        }

        /// <summary>
        /// Signs file on specified values
        /// </summary>
        /// <param name="ce"></param>
        /// <param name="sourceFile"></param>
        /// <param name="Result"></param>
        /// <param name="SignHere"></param>
        /// <param name="pageNumber"></param>
        /// <param name="Reason"></param>
        /// <param name="Location"></param>
        /// <returns></returns>
        private bool SignPdf(X509Certificate2 ce, string sourceFile, ref string Result, string SignHere, int pageNumber, string Reason, string Location)
        {
            PdfReader pageCountReader;
            try
            {
                X509CertificateParser parser = new X509CertificateParser();
                // The chain holds only the signing certificate, converted to BouncyCastle form
                // from its raw DER bytes.
                Org.BouncyCastle.X509.X509Certificate[] chain = new Org.BouncyCastle.X509.X509Certificate[] { parser.ReadCertificate(ce.RawData) };
                IExternalSignature externalSignature = new X509Certificate2Signature(ce, "SHA-256");
                // This reader only counts pages for the page choice below, and it is closed before
                // the copy is made.
                pageCountReader = new PdfReader(sourceFile);
                int n = pageCountReader.NumberOfPages;
                pageCountReader.Close();
                // CreateDirectory appends "temp\" to the full file path, so "C:\in\a.pdf" gives
                // the folder "C:\in\a.pdftemp\" and the copy "C:\in\a.pdftemp\a.pdf".
                string tempPath = CreateDirectory(sourceFile);
                string originalFileName = System.IO.Path.GetFileName(sourceFile);
                string tempFilePath = tempPath + originalFileName;
                CopyFile(sourceFile, tempFilePath);
                // From here on, both GetBox and the stamper read the copy. DesFile may then be the
                // original path, because FileMode.Create does not truncate the file being read.
                sourceFile = tempFilePath;
                string signedPath = DesFile;
                using (PdfReader pdfreader = new PdfReader(sourceFile))
                {
                    using (FileStream fs = new FileStream(signedPath, FileMode.Create))
                    {
                        // The '\0' version keeps the source PDF version, and append true writes
                        // the signature as an incremental update. This leaves the existing bytes,
                        // and any earlier signatures over them, unchanged.
                        using (PdfStamper pdfStamper = PdfStamper.CreateSignature(pdfreader, fs, '\0', null, true))
                        {
                            PdfSignatureAppearance appearance = pdfStamper.SignatureAppearance;

                            // DESCRIPTION mode draws only the signature text, with no image or
                            // name graphic.
                            appearance.RenderingMode = PdfSignatureAppearance.RenderingModes.DESCRIPTION;

                            appearance.Acro6Layers = true;

                            // A reason of only whitespace leaves the field unset. A null reason
                            // throws and is returned as the error text.
                            if (Reason.Trim().Length > 0)
                            {
                                appearance.Reason = Reason;
                            }

                            if (Location.Trim().Length > 0)
                            {
                                appearance.Location = Location;
                            }

                            // A page number of zero or less picks page 1 when SignHere is "Bottom
                            // Left" and the last page otherwise. The same expression is passed
                            // both to GetBox and as the signature page, so the box is measured on
                            // the page it is drawn on.
                            appearance.SetVisibleSignature(GetBox(SearchText, sourceFile, pageNumber <= 0 ? (SignHere == "Bottom Left" ? 1 : n) : pageNumber), pageNumber <= 0 ? (SignHere == "Bottom Left" ? 1 : n) : pageNumber, null);
                            // An estimated size of 0 lets iText size the signature. No CRL, OCSP
                            // or timestamp is added.
                            MakeSignature.SignDetached(appearance, externalSignature, chain, null, null, null, 0, CryptoStandard.CMS);
                            pdfStamper.Close();
                        }
                        fs.Dispose();
                    }
                    pdfreader.Close();
                }
                // This is reached only when signing succeeds. After an exception, the temp folder
                // and its copy remain.
                deleteTempFolder(tempPath);
            }
            catch (Exception ex3)
            {
                Result = ex3.Message;
                return false;
            }
            return true;
        }
    }

}
