/*
 * Tests Sign: finding certificates by thumbprint, the DSC folder path and its LOG switch, the
 * licence check, and SignPDF's choice of pages. SignPDF is gated by a private licence flag, so
 * Licensed sets that flag by reflection and removes odt.txt first. All tests share the Sign folder
 * collection, which runs one test at a time.
 */
using System.IO;
using System.Linq;
using System.Reflection;
using Xunit;

namespace cyvoDex.Tests
{
    /// <summary>Sign keeps its licence and time files in one folder, so these tests run one at a time.</summary>
    [CollectionDefinition("Sign folder", DisableParallelization = true)]
    public class SignFolder { }

    [Collection("Sign folder")]
    public class SignTests
    {
        /// <summary>
        /// Returns a Sign whose private licenseok field is true, which SignPDF needs to get past
        /// License Expired. If the field is renamed, GetField gives null and SetValue throws. It
        /// also deletes odt.txt from the DSC folder, so the signer starts without that file.
        /// </summary>
        public static Sign Licensed()
        {
            var sign = new Sign();
            typeof(Sign).GetField("licenseok", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(sign, true);
            File.Delete(sign.GetPath() + "odt.txt");
            return sign;
        }

        [Fact]
        public void CheckPinFindsTheCertificateByThumbprint()
        {
            var cert = TestFiles.Certificate();
            // checkPIN looks the certificate up by thumbprint, not by serial.
            Assert.True(new Sign().checkPIN(cert.Thumbprint, "1234").Result);
            // A well-formed thumbprint that no store certificate has.
            var missing = new Sign().checkPIN("00112233445566778899AABBCCDDEEFF00112233", "1234");
            Assert.False(missing.Result);
            Assert.Equal("No certificate Found", missing.Error_Detail);

            // A LOG folder in the DSC folder turns logging on; a file of that name leaves it off.
            string log = new Sign().GetPath() + "LOG";
            // A plain file named LOG must not break checkPIN.
            File.WriteAllText(log, "");
            try { Assert.True(new Sign().checkPIN(cert.Thumbprint, "1234").Result); }
            finally { File.Delete(log); }
            Directory.CreateDirectory(log);
            try
            {
                Assert.True(new Sign().checkPIN(cert.Thumbprint, "1234").Result);
                // With the folder in place, checkPIN writes exactly one file under LOG\PDF, and
                // that file contains checkPIN A3.
                Assert.Contains("checkPIN A3", File.ReadAllText(Directory.GetFiles(log + "\\PDF").Single()));
            }
            finally { Directory.Delete(log, true); }
        }

        [Fact]
        public void LoadCertificateStrLeavesOutSoftwareKeys()
        {
            var cert = TestFiles.Certificate();
            // Entries end with a thumbprint; the certificate the script makes must not be among
            // them.
            Assert.DoesNotContain(new Sign().LoadCertificateStr(), c => c.EndsWith(cert.Thumbprint));
        }

        [Fact]
        public void GetPathIsTheDscFolder()
        {
            string path = new Sign().GetPath();
            Assert.True(Path.IsPathRooted(path));
            // The trailing separator lets callers append a file name directly, as Licensed and the
            // licence test do.
            Assert.EndsWith(@"Temp\brasatia\DSC\", path);
        }

        [Fact]
        public void LicenceStaysInvalidAndSignPdfAnswersLicenseExpired()
        {
            var sign = new Sign();
            string folder = sign.GetPath();
            Directory.CreateDirectory(folder);
            File.Delete(folder + "license.dat");
            // With no license.dat, the check gives false.
            Assert.False(sign.checkLicense());

            // A one-word file is still not a licence.
            File.WriteAllText(folder + "license.dat", "LOG");
            Assert.False(sign.checkLicense());

            File.WriteAllLines(folder + "license.dat", new[] { "Company", "Name:Value", "Place:Value", "Date:Value" });
            // license.key goes in the working folder, not the DSC folder. Even with a four-line
            // license.dat, the check stays false.
            File.WriteAllText("license.key", "KEY");
            try
            {
                Assert.False(sign.checkLicense());
            }
            finally
            {
                File.Delete(folder + "license.dat");
                File.Delete("license.key");
            }

            string pdf = TestFiles.Pdf("Signatory");
            // No certificate is created here; the answer is still License Expired, and no output
            // file appears.
            var res = sign.SignPDF(pdf, pdf + ".out.pdf", "Signatory", "Anywhere", TestFiles.Serial, "", "", "1234", "");
            Assert.False(res.Result);
            Assert.Equal("License Expired", res.Error_Detail);
            Assert.False(File.Exists(pdf + ".out.pdf"));
        }

        /// <summary>
        /// Every case uses three pages that each hold the text. Anywhere signs only the last page,
        /// and an exclude value of 3 drops page 3 from Odd Pages, which leaves page 1.
        /// </summary>
        [Theory]
        [InlineData("First Page", "", new[] { 1 })]
        [InlineData("Last Page", "", new[] { 3 })]
        [InlineData("Even Pages", "", new[] { 2 })]
        [InlineData("Odd Pages", "", new[] { 1, 3 })]
        [InlineData("Middle Pages", "", new[] { 2 })]
        [InlineData("Odd Pages", "3", new[] { 1 })]
        [InlineData("Anywhere", "", new[] { 3 })]
        public void SignPdfSignsThePagesThatSignOnNames(string signOn, string excludePageNo, int[] pages)
        {
            var cert = TestFiles.Certificate();
            string pdf = TestFiles.Pdf("Signatory", "Signatory", "Signatory");
            string output = pdf + ".out.pdf";
            // After the two paths come the text, the page choice, the serial, the reason, the
            // location, the PIN and the excluded pages.
            var res = Licensed().SignPDF(pdf, output, "Signatory", signOn, cert.SerialNumber, "Approved", "Delhi", "1234", excludePageNo);
            Assert.True(res.Result, res.Error_Detail);
            Assert.Equal(output, res.OutputFile);
            var signatures = TestFiles.Signatures(output);
            Assert.Equal(pages, signatures.Select(s => s.Item1).ToArray());
            Assert.All(signatures, s => Assert.True(s.Item2));
        }

        [Fact]
        public void SignPdfSignsTheSameFilePageWiseAgain()
        {
            var cert = TestFiles.Certificate();
            string pdf = TestFiles.Pdf("Signatory", "Signatory", "Signatory");
            string output = pdf + ".out.pdf";
            Assert.True(Licensed().SignPDF(pdf, output, "Signatory", "Even Pages", cert.SerialNumber, "", "", "1234", "").Result);
            var res = Licensed().SignPDF(pdf, output, "Signatory", "Even Pages", cert.SerialNumber, "", "", "1234", "");
            Assert.True(res.Result, res.Error_Detail);
            // Signing the same source into the same output a second time still leaves a single
            // signature, on page 2.
            Assert.Equal(new[] { 2 }, TestFiles.Signatures(output).Select(s => s.Item1).ToArray());
        }

        [Fact]
        public void SignPdfPageWiseAnswersSignThisFailure()
        {
            string pdf = TestFiles.Pdf("Signatory", "Signatory");
            // An unknown serial on a page-wise choice gives the same message that WSign.SignThis
            // gives for an unknown serial.
            var res = Licensed().SignPDF(pdf, pdf + ".out.pdf", "Signatory", "First Page", "00", "", "", "1234", "");
            Assert.False(res.Result);
            Assert.Equal("Unable to Fetch Detail", res.Error_Detail);
        }
    }
}
