using System.Net;
using System.Net.Sockets;
using FENLALIO;
using LicenceServer;
using NUnit.Framework;

namespace CsTests
{
    /// <summary>
    /// The account client (UcSysAPI) that every licence check and sign-in goes through, pointed at the
    /// licence-server stand-in on 127.0.0.1: a refusal becomes the client's own failure (False, no token,
    /// no account, no specialty), also for a token set back from a saved file, and also with no server.
    /// </summary>
    [TestFixture]
    public class UcSysAPITests
    {
        private RefusingServer server;

        private static string FreePrefix()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return "http://127.0.0.1:" + port + "/";
        }

        [OneTimeSetUp]
        public void StartServer()
        {
            server = new RefusingServer(FreePrefix());
            server.Start();
        }

        [OneTimeTearDown]
        public void StopServer()
        {
            server.Dispose();
        }

        [Test]
        public void SignInIsRefusedWithTheServersReason()
        {
            var api = new UcSysAPI(server.Prefix, "key-id", "key");
            string msg = null;

            Assert.That(api.IsLoginResult("user", "password", ref msg), Is.False);
            Assert.That(msg, Is.EqualTo(RefusingServer.Refusal));
            Assert.That(api.IsTokenID, Is.False);
            Assert.That(api.GetUserName(), Is.Empty);
        }

        [Test]
        public void SavedTokenGetsNoAccountNoSpecialtyNoSession()
        {
            var api = new UcSysAPI(server.Prefix, "key-id", "key") { TokenID = "token-from-TokenID.config" };

            Assert.That(api.GetBackUserApplyInfo(api.TokenID), Is.Null);
            Assert.That(api.UseOnLine(), Is.False);
            Assert.That(api.GetSpecialtyList(), Is.Empty);
            Assert.That(api.IsHasUsableSpecialty(), Is.False);
            Assert.That(api.IsSpecialtyOverdue(FENLALIO.Model.SpecialtyType.土建), Is.False);
            Assert.That(api.GetPayPageHttpsUrl(), Is.Empty);
            Assert.That(api.GetUserDirectoryList(), Is.Null);
        }

        [Test]
        public void NoServerIsARefusalNotAnError()
        {
            var api = new UcSysAPI(FreePrefix(), "key-id", "key") { TokenID = "saved" };
            string msg = null;

            Assert.That(api.IsLoginResult("user", "password", ref msg), Is.False);
            Assert.That(msg, Is.Not.Empty);
            Assert.That(api.GetBackUserApplyInfo(api.TokenID), Is.Null);
            Assert.That(api.IsHasUsableSpecialty(), Is.False);
        }
    }
}
