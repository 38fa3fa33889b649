/*
 * Signs PDF files with a certificate from the current user's personal store, but only after a
 * local license check and a date check against a web service. checkLicense has to run first on the
 * same instance, because it sets licenseok, and also comp in the key-file case, and SignPDF reads
 * both before doing anything. SignPDF then checks or refreshes an encrypted date record in odt.txt
 * under the working folder. It then hands either the whole file or single pages to WSign. For the
 * page-selective modes it chains numbered temporary copies, each step's output feeding the next.
 * LoadCertificateStr and checkPIN let a caller pick a certificate by thumbprint and test its PIN
 * before signing.
 */
using System;
using System.Collections.Generic;
using System.Text;
using iTextSharp.text.pdf;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security;
using System.Security.AccessControl;
using Org.BouncyCastle.X509;
using cyvoDex.brasatia;
using System.Linq;
using System.IO;
using EEBRegIn_MM_02;

namespace cyvoDex
{
    /// <summary>
    /// License state is kept per instance, so a new Sign starts unlicensed until checkLicense
    /// succeeds on it.
    /// </summary>
    public class Sign
    {
        /// <summary>
        /// Cached license result. Once it is true, checkLicense returns at once without reading any
        /// file or registry value again.
        /// </summary>
        private bool licenseok = false;
        /// <summary>
        /// Working folder on the system drive, e.g. a system directory of C:\Windows\system32 gives
        /// root "C:\". It ends with a separator, so the logs, license files, odt.txt and the Temp
        /// copies are named by plain concatenation.
        /// </summary>
        private string path = Path.GetPathRoot(Environment.SystemDirectory + Path.DirectorySeparatorChar) + @"Temp\brasatia\DSC\";
        /// <summary>
        /// Company identifier taken from the first line of license.dat in the key-file branch and
        /// sent to GetCompanyDate. It stays empty in the LOG branch.
        /// </summary>
        private string comp = "";

        public Sign()
        {

        }

        /// <summary>
        /// Logging is opt-in: nothing is written unless a LOG folder already exists under path.
        /// LOG\PDF is created on demand, and entries are appended to one file per local day.
        /// </summary>
        private void Log(string s)
        {
            if (Directory.Exists(path + "LOG"))
            {
                if (!Directory.Exists(path + "LOG\\PDF"))
                {
                    Directory.CreateDirectory(path + "LOG\\PDF");
                }
                File.AppendAllText(path + "LOG\\PDF\\log(" + DateTime.Now.ToString("MMM-dd-yyyy") + ").txt", DateTime.Now + ": " + s + Environment.NewLine);
            }
        }

        /// <summary>
        /// Reverses Encrypt. The base64 input must hold a 32-byte salt, a 16-byte IV, then the
        /// ciphertext. The 32-byte key is derived with PBKDF2 at 1000 iterations, and decryption
        /// uses AES in CBC mode with PKCS7 padding. A wrong passphrase or damaged input normally
        /// ends in an exception, which the callers catch.
        /// </summary>
        private static string Decrypt(string cipherText, string passPhrase)
        {
            byte[] cipherTextBytes0 = Convert.FromBase64String(cipherText);
            byte[] saltStringBytes = cipherTextBytes0.Take(32).ToArray();
            byte[] ivStringBytes = cipherTextBytes0.Skip(32).Take(16).ToArray();
            byte[] cipherTextBytes = cipherTextBytes0.Skip(48).Take(cipherTextBytes0.Length - 48).ToArray();
            using (var password = new Rfc2898DeriveBytes(passPhrase, saltStringBytes, 1000))
            {
                var keyBytes = password.GetBytes(32);
                using (var symmetricKey = new RijndaelManaged())
                {
                    symmetricKey.BlockSize = 128;
                    symmetricKey.Mode = CipherMode.CBC;
                    symmetricKey.Padding = PaddingMode.PKCS7;
                    using (var decryptor = symmetricKey.CreateDecryptor(keyBytes, ivStringBytes))
                    {
                        using (var memoryStream = new MemoryStream(cipherTextBytes))
                        {
                            using (var cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read))
                            {
                                // Sized to the ciphertext, because the plaintext left after
                                // padding is removed is never longer.
                                byte[] plainTextBytes = new byte[cipherTextBytes.Length];

                                // Only the bytes actually returned by this single Read are decoded
                                // as UTF-8.
                                int decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length);
                                memoryStream.Close();
                                cryptoStream.Close();
                                return Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fresh random salt and IV on every call, so the same plaintext encrypts differently each
        /// time. The output is base64 of salt, IV and ciphertext joined in that order, which is
        /// exactly the layout Decrypt expects.
        /// </summary>
        private static string Encrypt(string plainText, string passPhrase)
        {
            byte[] saltStringBytes = new byte[32];
            byte[] ivStringBytes = new byte[16];
            using (var rng = new RNGCryptoServiceProvider())
            {
                rng.GetBytes(saltStringBytes);
                rng.GetBytes(ivStringBytes);
            }
            byte[] plainTextBytes = Encoding.UTF8.GetBytes(plainText);
            using (var password = new Rfc2898DeriveBytes(passPhrase, saltStringBytes, 1000))
            {
                var keyBytes = password.GetBytes(32);
                using (var symmetricKey = new RijndaelManaged())
                {
                    symmetricKey.BlockSize = 128;
                    symmetricKey.Mode = CipherMode.CBC;
                    symmetricKey.Padding = PaddingMode.PKCS7;
                    using (var encryptor = symmetricKey.CreateEncryptor(keyBytes, ivStringBytes))
                    {
                        using (var memoryStream = new MemoryStream())
                        {
                            using (var cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
                            {
                                cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length);
                                // Writes the final padded block; without it the memory stream
                                // would lack the last bytes and Decrypt would fail.
                                cryptoStream.FlushFinalBlock();
                                return Convert.ToBase64String(saltStringBytes.Concat(ivStringBytes).Concat(memoryStream.ToArray()).ToArray());
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads license.dat from the working folder. A first line of "LOG", in any case, selects
        /// the registry-date mode; any other first line selects the key-file mode. A missing file
        /// returns false. Errors in the LOG branch are swallowed and leave false, while errors in
        /// the key-file branch reach the caller.
        /// </summary>
        public bool checkLicense()
        {

            if (!licenseok)
            {
                if (File.Exists(path + "license.dat") == true)
                {
                    string[] files = File.ReadAllLines(path + "license.dat");
                    // An empty license.dat throws here, because files[0] does not exist.
                    if (files[0].ToUpper() == "LOG")
                    {
                        string subKey = @"Software\brasatia";
                        try
                        {
                            if (Microsoft.Win32.Registry.CurrentUser.OpenSubKey(subKey) == null)
                            {
                                licenseok = false;
                            }
                            else
                            {
                                // Reads MyKey under the current user's subkey and decrypts it to a
                                // digit string.
                                string date = Decrypt(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(subKey, false).GetValue("MyKey").ToString(), "<passphrase>");
                                // Subtracts the number formed by the string's own first four
                                // digits from the whole number. The result is then read as
                                // yyyyMMdd, and a malformed value throws into the empty catch.
                                date = Convert.ToString(date.ToInt() - date.Substring(0, 4).ToInt());
                                TimeSpan aa = DateTime.Now.Subtract(new DateTime(date.Substring(0, 4).ToInt(), date.Substring(4, 2).ToInt(), date.Substring(6, 2).ToInt()));
                                // More than 180 days after that date means unlicensed; otherwise
                                // the result is cached as licensed.
                                if (aa.TotalDays > 180)
                                    licenseok = false;
                                else
                                {
                                    licenseok = true;
                                }
                            }
                        }
                        catch
                        {
                        }
                    }
                    else
                    {
                        // Path.Combine with a single argument returns it unchanged, so license.key
                        // is resolved against the process's current directory, not against path.
                        string st = File.ReadAllText(Path.Combine("license.key"));

                        comp = files[0].ToString();

                        RegIn.LicenseInfo x = new RegIn.LicenseInfo();
                        // Lines two to four of license.dat must each look like "a:b". The parts
                        // before the colons and the parts after them go to IsAuthentic along with
                        // the key file text. A line without a colon throws.
                        if (x.IsAuthentic(files[1].Split(':')[0], files[2].Split(':')[0], files[3].Split(':')[0], st, files[1].Split(':')[1], files[2].Split(':')[1], files[3].Split(':')[1], true))
                        {
                            licenseok = true;
                        }
                    }
                }
            }
            return licenseok;
        }

        /// <summary>
        /// Returns one "UPN -&gt; thumbprint" entry for each certificate in CurrentUser\My that has
        /// a private key, has not expired, and whose RSA CSP key reports a hardware device. Keys
        /// that are not RSACryptoServiceProvider, or that throw on access, are skipped silently.
        /// The thumbprint part is what checkPIN looks up.
        /// </summary>
        public string[] LoadCertificateStr()
        {
            var certificates = new List<string>();

            X509Store certificateStore = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            certificateStore.Open(OpenFlags.ReadOnly);
            X509Certificate2Enumerator certificateEnumerator = certificateStore.Certificates.GetEnumerator();
            while (certificateEnumerator.MoveNext())
            {
                X509Certificate2 certificate = certificateEnumerator.Current;

                if (certificate.HasPrivateKey)
                {
                    // Keeps only certificates whose NotAfter is still in the future.
                    if (DateTime.Compare(certificate.NotAfter, DateTime.Now) > 0)
                    {
                        try
                        {
                            if (((RSACryptoServiceProvider)certificate.PrivateKey).CspKeyContainerInfo.HardwareDevice)
                            {
                                Org.BouncyCastle.X509.X509CertificateParser cp = new X509CertificateParser();
                                Org.BouncyCastle.X509.X509Certificate[] chain1 = new Org.BouncyCastle.X509.X509Certificate[] { cp.ReadCertificate(certificate.RawData) };
                                string upn = certificate.GetNameInfo(X509NameType.UpnName, false);

                                certificates.Add(upn + " -> " + certificate.Thumbprint);

                            }
                        }
                        catch
                        {
                        }

                    }
                }
            }
            var arr = certificates.ToArray();
            certificateStore.Close();
            return arr;
        }

        /// <summary>
        /// Looks up the certificate by thumbprint and reopens its key container with the PIN as the
        /// key password. Result is true if that succeeds, and false with the exception message if
        /// it fails. Nothing is signed here.
        /// </summary>
        public Response checkPIN(string srNo, string pin)
        {
            Response resp = new Response();
            try
            {
                X509Store certificateStore = new X509Store(StoreName.My, StoreLocation.CurrentUser);
                certificateStore.Open(OpenFlags.ReadOnly | OpenFlags.OpenExistingOnly);
                Log("checkPIN A");

                // validOnly is false, so expired or untrusted certificates still match the
                // thumbprint.
                X509Certificate2Collection certificates = certificateStore.Certificates.Find(X509FindType.FindByThumbprint, srNo, false);
                Log("checkPIN Count=>" + certificates.Count);
                X509Certificate2 certificate = null;
                if (certificates.Count == 0)
                {
                    resp.Error_Detail = "No certificate Found";
                    resp.Result = false;
                    return resp;
                }
                else
                {
                    if (certificates.Count > 0)
                    {
                        X509Certificate2Enumerator enumerator = certificates.GetEnumerator();
                        // Only the first match is used if several certificates share the
                        // thumbprint.
                        enumerator.MoveNext();
                        certificate = enumerator.Current;
                    }
                }
                Log("checkPIN A0");



                Log("checkPIN A05");
                SecureString securePin = SecStringMake(pin);

                Log("checkPIN A1");
                RSACryptoServiceProvider rsaProvider = (RSACryptoServiceProvider)certificate.PrivateKey;
                Log("checkPIN A2");
                // Names the same container as the existing key through its provider type, provider
                // name and container name, and passes the PIN as a SecureString.
                CspParameters csp = new CspParameters(rsaProvider.CspKeyContainerInfo.ProviderType, rsaProvider.CspKeyContainerInfo.ProviderName, rsaProvider.CspKeyContainerInfo.KeyContainerName, new CryptoKeySecurity(), securePin);
                try
                {
                    Log("checkPIN A3");
                    // Construction alone serves as the PIN test; a rejected PIN surfaces as the
                    // exception caught below.
                    new RSACryptoServiceProvider(csp);
                    resp.Result = true;
                }
                catch (Exception ex)
                {
                    resp.Error_Detail = ex.Message;
                    resp.Result = false;
                    return resp;
                }
            }
            catch (Exception ex)
            {
                // The "Error=> " prefix separates store or lookup failures from the inner PIN
                // failures, which carry the bare message.
                resp.Error_Detail = "Error=> " + ex.Message;
                resp.Result = false;
                return resp;
            }

            return resp;
        }

        /// <summary>
        /// Copies the PIN into a SecureString one character at a time; a null input throws on
        /// ToCharArray.
        /// </summary>
        private SecureString SecStringMake(string insertValue)
        {
            SecureString secureS = new SecureString();
            char[] chararray = insertValue.ToCharArray();
            for (int i = 0; i < chararray.Length; i++)
            {
                secureS.AppendChar(chararray[i]);
            }
            return secureS;
        }



        /// <summary>
        /// Exposes the working folder so callers can find logs and license files.
        /// </summary>
        public string GetPath()
        {
            return path;
        }

        /// <summary>
        /// Stops early when unlicensed or when the date check fails, then signs. "Anywhere" and
        /// "Page Wise Loc" sign the file in one WSign call. The other SignOn values walk the pages
        /// one at a time. SrNo and PIN are passed straight through to WSign.SignThis.
        /// </summary>
        public Response SignPDF(string filePath, string OutFilePath, string SignLocation, string SignOn, string SrNo, string Reason, string Location, string PIN, string ExcludePageNo)
        {
            // A blank output path means the signed result overwrites the input file.
            if (OutFilePath.Trim().Length == 0)
            {
                OutFilePath = filePath;
            }
            Response resp = new Response();
            // Depends on an earlier successful checkLicense on this same instance.
            if (licenseok == false)
            {
                resp.Result = false;
                resp.Error_Detail = "License Expired";
                return resp;

            }

            #region check Licencing Time
            // odt.txt holds an encrypted record. A passing check writes the company date, the
            // server date and today's local day. A failing check writes the two dates followed by
            // "#". Errors in this first-run branch, such as an unreachable service, are swallowed
            // and signing continues.
            try
            {
                if (!File.Exists(path + "odt.txt"))
                {
                    // The same credential header is attached to both service objects.
                    AuthHeader aa = new AuthHeader();
                    Service1 ss = new Service1();
                    aa.UserName = "<username>";
                    aa.Password = "<password>";
                    ss.AuthHeaderValue = aa;
                    // The company date comes back encrypted and is decrypted with the shared key;
                    // its first eight characters are read as yyyyMMdd.
                    var dec = Decrypt(ss.GetCompanyDate(comp), RegIn.LicenseInfo.strKey);
                    Service1 ss1 = new Service1();
                    ss1.AuthHeaderValue = aa;
                    var serverdt = ss1.GetDateTime();

                    DateTime companyDate = new DateTime(dec.Substring(0, 4).ToInt(), dec.Substring(4, 2).ToInt(), dec.Substring(6, 2).ToInt());
                    DateTime serverDate = new DateTime(serverdt.Substring(0, 4).ToInt(), serverdt.Substring(4, 2).ToInt(), serverdt.Substring(6, 2).ToInt());
                    TimeSpan ts = serverDate.Date.Subtract(companyDate);
                    // Both dates are at midnight, so any server date at least one day after the
                    // company date fails: the same day gives 0 minutes, the next day gives 1440. A
                    // server date earlier than the company date gives a negative value and passes.
                    if (ts.TotalMinutes > 300)
                    {
                        resp.Result = false;
                        resp.Error_Detail = "Kindly Check Your Date and Time, it required to match with Live Server";
                        // This record has only two comma fields, so every later Split(',')[2]
                        // throws, and each following call is rejected through the catch blocks
                        // until odt.txt is replaced.
                        File.WriteAllText(path + "odt.txt", Encrypt(dec + "," + serverdt + "#", RegIn.LicenseInfo.strKey));
                        return resp;
                    }
                    else
                    {
                        // The array holds the two dates and today's local date, with comma pieces
                        // between them, so the third field is the day of this check.
                        File.WriteAllText(path + "odt.txt", Encrypt(new[] { dec, ",", serverdt, ",", DateTime.Now.ToString("MMM-dd-yyyy") }.StringMerger(), RegIn.LicenseInfo.strKey));
                    }
                }
                else
                {
                    try
                    {

                        var lastTime = Decrypt(File.ReadAllText(path + "odt.txt"), RegIn.LicenseInfo.strKey);
                        // A third field of "L" forces an online recheck; any other value is
                        // compared with today first.
                        if (lastTime.Split(',')[2].ToString() != "L")
                        {
                            var ln = lastTime.Split(',')[2].ToString().ToDouble();
                            if (ln != DateTime.Now.ToString("MMM-dd-yyyy").ToDouble())
                            {
                                AuthHeader aa = new AuthHeader();
                                Service1 ss = new Service1();
                                aa.UserName = "<username>";
                                aa.Password = "<password>";
                                ss.AuthHeaderValue = aa;
                                var dec = Decrypt(ss.GetCompanyDate(comp), RegIn.LicenseInfo.strKey);
                                Service1 ss1 = new Service1();
                                ss1.AuthHeaderValue = aa;
                                var serverdt = ss1.GetDateTime();

                                DateTime companyDate = new DateTime(dec.Substring(0, 4).ToInt(), dec.Substring(4, 2).ToInt(), dec.Substring(6, 2).ToInt());
                                DateTime serverDate = new DateTime(serverdt.Substring(0, 4).ToInt(), serverdt.Substring(4, 2).ToInt(), serverdt.Substring(6, 2).ToInt());
                                TimeSpan ts = serverDate.Date.Subtract(companyDate);
                                if (ts.TotalMinutes > 300)
                                {
                                    resp.Result = false;
                                    resp.Error_Detail = "Kindly Check Your Date and Time, it required to match with Live Server";
                                    File.WriteAllText(path + "odt.txt", Encrypt(dec + "," + serverdt + "#", RegIn.LicenseInfo.strKey));
                                    return resp;
                                }
                                else
                                {
                                    File.WriteAllText(path + "odt.txt", Encrypt(new[] { dec, ",", serverdt, ",", DateTime.Now.ToString("MMM-dd-yyyy") }.StringMerger(), RegIn.LicenseInfo.strKey));
                                }
                            }
                        }
                        else
                        {
                            AuthHeader aa = new AuthHeader();
                            Service1 ss = new Service1();
                            aa.UserName = "<username>";
                            aa.Password = "<password>";
                            ss.AuthHeaderValue = aa;
                            var dec = Decrypt(ss.GetCompanyDate(comp), RegIn.LicenseInfo.strKey);
                            Service1 ss1 = new Service1();
                            ss1.AuthHeaderValue = aa;
                            var serverdt = ss1.GetDateTime();

                            DateTime companyDate = new DateTime(dec.Substring(0, 4).ToInt(), dec.Substring(4, 2).ToInt(), dec.Substring(6, 2).ToInt());
                            DateTime serverDate = new DateTime(serverdt.Substring(0, 4).ToInt(), serverdt.Substring(4, 2).ToInt(), serverdt.Substring(6, 2).ToInt());
                            TimeSpan ts = serverDate.Date.Subtract(companyDate);
                            if (ts.TotalMinutes > 300)
                            {
                                resp.Result = false;
                                resp.Error_Detail = "Kindly Check Your Date and Time, it required to match with Live Server";
                                File.WriteAllText(path + "odt.txt", Encrypt(dec + "," + serverdt + "#", RegIn.LicenseInfo.strKey));
                                return resp;
                            }
                            else
                            {
                                File.WriteAllText(path + "odt.txt", Encrypt(new[] { dec, ",", serverdt, ",", DateTime.Now.ToString("MMM-dd-yyyy") }.StringMerger(), RegIn.LicenseInfo.strKey));
                            }
                        }

                    }
                    catch
                    {
                        // Any failure while reading, decrypting or parsing the existing record, or
                        // while calling the service in this branch, is reported as a date
                        // mismatch.
                        resp.Result = false;
                        resp.Error_Detail = "Kindly Check Your Date and Time, it required to match with Live Server";
                        return resp;
                    }



                }
            }
            catch
            {
            }
            try
            {
                // Second pass: a record whose third field is "L", or a record that cannot be
                // parsed, blocks signing.
                if (File.Exists(path + "odt.txt"))
                {
                    string lastTime = Decrypt(File.ReadAllText(path + "odt.txt"), RegIn.LicenseInfo.strKey);

                    if (lastTime.Split(',')[2].ToString() == "L")
                    {
                        resp.Result = false;
                        resp.Error_Detail = "Kindly Check Your Date and Time, it required to match with Live Server";
                        return resp;
                    }

                }
            }
            catch
            {
                resp.Result = false;
                resp.Error_Detail = "Kindly Check Your Date and Time, it required to match with Live Server";
                return resp;
            }
            #endregion



            if (!Directory.Exists(path + "Temp")) { Directory.CreateDirectory(path + "Temp"); }
            // Tracks the index of the newest temporary copy. 0 means the page loop never ran.
            int signedPages = 0;
            try
            {
                if (!Directory.Exists(path + "Temp")) { Directory.CreateDirectory(path + "Temp"); }
            }
            catch { }
            // These two modes sign the whole file in a single WSign call with page number 0.
            if (SignOn == "Anywhere" || SignOn == "Page Wise Loc")
            {
                resp = new WSign(filePath, SignLocation, path, OutFilePath).SignThis(SrNo, PIN, SignOn, 0, Reason, Location);
                resp.OutputFile = OutFilePath;
            }
            else
            {
                string tempPath = path + "Temp";
                // Starts a chain of copies. Step j reads copy j and writes copy j+1, then deletes
                // copy j. For a three-page report.pdf: report0.pdf, report1.pdf, report2.pdf, then
                // report3.pdf is copied to the output.
                File.Copy(filePath, string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), "0", Path.GetExtension(filePath)), true);
                PdfReader pdfReader = new PdfReader(filePath);
                int pagesCount = pdfReader.NumberOfPages;
                pdfReader.Close();
                pdfReader.Dispose();
                bool excluded;

                for (int j = 0; j < pagesCount; j++)
                {
                    // Comma-separated, 1-based page numbers; blank entries are ignored, so "2, ,4"
                    // excludes pages 2 and 4.
                    string[] excludedPages = ExcludePageNo.Split(',');
                    excluded = false;
                    foreach (var key in excludedPages)
                    {
                        if ((key.Trim().Length > 0) && (key.ToInt() == (j + 1)))
                        {
                            excluded = true;
                            break;
                        }
                    }
                    if (excluded == true)
                    {
                        // Excluded pages pass through unchanged, but the chain still advances one
                        // copy.
                        signedPages = j + 1;
                        File.Copy(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), j.ToString(), Path.GetExtension(filePath)), string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), (j + 1).ToString(), Path.GetExtension(filePath)));
                        File.Delete(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), j.ToString(), Path.GetExtension(filePath)));
                    }
                    else
                    {
                        bool skip = false;
                        // A SignOn value matching no case leaves skip false, so every page that is
                        // not excluded gets signed.
                        switch (SignOn)
                        {
                            case "First Page":
                                if (j != 0)
                                {
                                    skip = true;
                                }

                                break;
                            case "Last Page":
                                if (j + 1 != pagesCount)
                                {
                                    skip = true;
                                }
                                break;
                            case "Even Pages":
                                // Even and odd use 1-based page numbers, so "Even Pages" signs
                                // pages 2, 4 and so on.
                                if ((j + 1) % 2 != 0)
                                { skip = true; }
                                break;
                            case "Odd Pages":
                                if ((j + 1) % 2 == 0)
                                { skip = true; }
                                break;
                            case "Middle Pages":
                                // Skips the first and last pages, so a one-page or two-page file
                                // gets no signature in this mode.
                                if (j == 0 || j + 1 == pagesCount)
                                {
                                    skip = true;
                                }
                                break;

                        }
                        if (!skip)
                        {
                            resp = new WSign(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), j.ToString(), Path.GetExtension(filePath)), SignLocation, path, string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), (j + 1).ToString(), Path.GetExtension(filePath))).SignThis(SrNo, PIN, SignOn, j + 1, Reason, Location);
                            File.Delete(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), j.ToString(), Path.GetExtension(filePath)));
                            signedPages = j + 1;
                            // The first failed page stops the loop; the copy for that step stays
                            // in Temp and the output is not written.
                            if (resp.Result == false)
                            {
                                break;
                            }
                        }
                        else
                        {
                            signedPages = j + 1;
                            File.Copy(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), j.ToString(), Path.GetExtension(filePath)), string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), (j + 1).ToString(), Path.GetExtension(filePath)));
                            File.Delete(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), j.ToString(), Path.GetExtension(filePath)));
                        }
                    }
                }

                if (resp.Result)
                {
                    // The final copy in the chain replaces any existing output file, and only when
                    // the last response reports success.
                    File.Copy(string.Concat(tempPath, "\\", Path.GetFileNameWithoutExtension(filePath), signedPages.ToString(), Path.GetExtension(filePath)), OutFilePath, true);
                }

                resp.OutputFile = OutFilePath;
            }


            // Best-effort cleanup; errors are ignored so they never change the response.
            try
            {
                if (File.Exists(path + "\\temp-" + filePath))
                {
                    File.Delete(path + "\\temp-" + filePath);
                }
            }
            catch { }
            try
            {
                // Removes the last chained copy, using the same name pattern as the loop.
                if (File.Exists(path + "Temp\\" + (signedPages == 0 ? filePath : Path.GetFileNameWithoutExtension(filePath) + signedPages.ToString() + Path.GetExtension(filePath))))
                {
                    File.Delete(path + "Temp\\" + (signedPages == 0 ? filePath : Path.GetFileNameWithoutExtension(filePath) + signedPages.ToString() + Path.GetExtension(filePath)));
                }
            }
            catch { }
            return resp;

        }

    }
}
