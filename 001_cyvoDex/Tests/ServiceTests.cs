using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Threading;
using System.Web.Services.Protocols;
using cyvoDex.brasatia;
using Xunit;

namespace cyvoDex.Tests
{
    /// <summary>Runs the vendor service's stand-in at the address of Service1's setting.</summary>
    public sealed class ServiceStandIn : IDisposable
    {
        /// <summary>
        /// The host process, kept so that Dispose can stop it.
        /// </summary>
        private readonly Process process;

        /// <summary>
        /// xUnit builds one instance for the whole ServiceTests class and disposes it after the
        /// last test.
        /// </summary>
        public ServiceStandIn()
        {
            var url = new Uri(new Service1().Url);
            // The loop below climbs from the test output folder to the folder that holds the
            // solution file, where the stub site lives.
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "cyvoDex-GarroNia-BusyNetLib.slnx"))) root = Path.GetDirectoryName(root.TrimEnd('/'));
            string site = Path.Combine(root, "stubs", "brasatia-service");
            // The host is given the scheme, host and port with a trailing slash, then the site
            // folder; UseShellExecute false starts mono without a shell.
            process = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(site, "bin", "ServiceHost.exe") + "\" " + url.GetLeftPart(UriPartial.Authority) + "/ \"" + site + "\"") { UseShellExecute = false });
            // Polls with a TCP connect up to 100 times, 100 ms apart, about 10 seconds in all. The
            // first accepted connection ends the constructor; if none is accepted, it returns
            // anyway and the calls fail later.
            for (int i = 0; i < 100; i++)
            {
                try { new TcpClient(url.Host, url.Port).Close(); return; }
                catch (SocketException) { Thread.Sleep(100); }
            }
        }

        /// <summary>
        /// Kills the host and waits for it to exit.
        /// </summary>
        public void Dispose()
        {
            process.Kill();
            process.WaitForExit();
        }
    }

    /// <summary>
    /// Shares the non-parallel collection with SignTests because the last test signs through Sign
    /// and its DSC folder.
    /// </summary>
    [Collection("Sign folder")]
    public class ServiceTests : IClassFixture<ServiceStandIn>
    {
        [Fact]
        public void ConstructorTakesTheSettingsAddress()
        {
            var service = new Service1();
            Assert.Equal("http://127.0.0.1:8095/Service1.asmx", service.Url);
            // Setting Url leaves default credentials off.
            Assert.False(service.UseDefaultCredentials);
            service.Url = "http://localhost:8095/Service1.asmx";
            Assert.Equal("http://localhost:8095/Service1.asmx", service.Url);
            Assert.False(service.UseDefaultCredentials);
        }

        [Fact]
        public void SignInChecksAnswerTheUsersNumber()
        {
            var service = new Service1();
            Assert.Equal(101, service.IsValidUserDVAT(1, "admin", "admin@123"));
            Assert.Equal(0, service.IsValidUserDVAT(1, "admin", "wrong"));
            Assert.Equal(202, service.NewIsValidUser(2, "accounts", "acc@456", 1));
            Assert.Equal(0, service.NewIsValidUser(1, "accounts", "acc@456", 1));

            double dvat = -1, newUser = -1;
            var done = new CountdownEvent(2);
            service.IsValidUserDVATCompleted += (s, e) => { dvat = e.Result; done.Signal(); };
            service.IsValidUserDVATAsync(1, "admin", "admin@123");
            // The second call goes through another client, so each instance has only one pending
            // asynchronous call.
            var other = new Service1();
            other.NewIsValidUserCompleted += (s, e) => { newUser = e.Result; done.Signal(); };
            other.NewIsValidUserAsync(2, "accounts", "acc@456", 1);
            // Fails after 10 seconds if either Completed event has not fired. The handlers store
            // their results before signalling.
            Assert.True(done.Wait(10000));
            Assert.Equal(101, dvat);
            Assert.Equal(202, newUser);
        }

        [Fact]
        public void EventDataSetsComeFromTheServiceFiles()
        {
            var service = new Service1();
            var calendar = service.getEventCalander();
            // Titles come back in row order.
            Assert.Equal(new[] { "GSTR-1 due", "TDS return due" }, calendar.Tables["Event"].Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Title"]));
            Assert.Equal(3, service.getEventMaster().Tables["Master"].Rows.Count);

            System.Data.DataSet asyncCalendar = null, asyncMaster = null;
            var done = new CountdownEvent(2);
            service.getEventCalanderCompleted += (s, e) => { asyncCalendar = e.Result; done.Signal(); };
            var master = new Service1();
            master.getEventMasterCompleted += (s, e) => { asyncMaster = e.Result; done.Signal(); };
            service.getEventCalanderAsync();
            master.getEventMasterAsync();
            Assert.True(done.Wait(10000));
            Assert.Equal(2, asyncCalendar.Tables["Event"].Rows.Count);
            Assert.Equal("Advance Tax", asyncMaster.Tables["Master"].Rows[2]["Name"]);
        }

        [Fact]
        public void LicenceTimeCheckIsRefusedAndSigningGoesOnBehindTheGate()
        {
            var service = new Service1 { AuthHeaderValue = new AuthHeader { UserName = "user", Password = "pass" } };
            Assert.Contains("user", Assert.Throws<SoapException>(() => service.GetCompanyDate("Company")).Message);
            Assert.Throws<SoapException>(() => service.GetDateTime());

            var cert = TestFiles.Certificate();
            string pdf = TestFiles.Pdf("Signatory");
            // Without a licence, SignPDF answers License Expired. Licensed gets past that gate,
            // and its signed copy verifies.
            Assert.Equal("License Expired", new Sign().SignPDF(pdf, pdf + ".a.pdf", "Signatory", "Anywhere", cert.SerialNumber, "", "", "", "").Error_Detail);
            var res = SignTests.Licensed().SignPDF(pdf, pdf + ".b.pdf", "Signatory", "Anywhere", cert.SerialNumber, "", "", "", "");
            Assert.True(res.Result, res.Error_Detail);
            Assert.True(TestFiles.Signatures(pdf + ".b.pdf").Single().Item2);
        }
    }
}
