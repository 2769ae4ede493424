/*
 * Runs the client's sync jobs (RETOUR, ALLER and FACFOURN, or all three when the mode is null)
 * against a PortalServer on a free loopback port, then checks what ends up on disk on both sides.
 * The constructor creates a new temp folder and makes it the working directory. It then creates
 * the client RSA key and starts the portal with its data under "portal". Dispose stops the portal
 * and restores the working directory. A typical test pairs through Pair, writes and registers the
 * settings with Settings, seeds files with Write, calls ExecuteSync and compares the sorted
 * listings returned by Files.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using LanteNoDll;
using LanteNoDll.Models;
using LanteNoService;
using Newtonsoft.Json.Linq;
using Portal;
using Xunit;

namespace LanteNo.Tests
{
    // The service's sync jobs through SuiteEntrepriseManager.ExecuteSync, as "-task" calls it, against the portal
    // stand-in (stubs/Portal) started here. Each test runs in a folder of its own, which holds the client's fixed
    // folder "C:\Users\Public\LanteNo" (CHEMIN_SETTINGS_CONFIG.txt, key/cert.xml).
    public class SyncTests : IDisposable
    {
        /// <summary>
        /// xUnit creates one instance per test, so each test gets its own random folder and no test
        /// sees another test's files.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "lanteno-tests", Path.GetRandomFileName());
        /// <summary>
        /// The working directory is process-wide, so it is saved here for Dispose to put back.
        /// </summary>
        private readonly string oldDir = Environment.CurrentDirectory;
        private readonly PortalServer portal;
        private readonly int port;

        public SyncTests()
        {
            Directory.CreateDirectory(dir);
            // The working directory is switched before anything else, so relative paths used by
            // the client, including its base folder, resolve inside this test's folder.
            Environment.CurrentDirectory = dir;
            Directory.CreateDirectory(Path.Combine(SuiteEntrepriseManager.baseDir, "key"));
            // The key folder is created first because the client key is written under it. Pair
            // later exports this key and signs with it.
            RsaClientCertificateManager.GenerateRsaKey();
            port = FreePort();
            // The portal keeps its outbox, inbox and factures folders under dir/portal, so Write
            // and Files can reach them as "portal/...".
            portal = new PortalServer(port, Path.Combine(dir, "portal")).Start();
        }

        public void Dispose()
        {
            portal.Stop();
            Environment.CurrentDirectory = oldDir;
        }

        /// <summary>
        /// Binding to port 0 lets the OS pick an unused port. The listener is stopped at once so
        /// the port is free for the portal or the relay to bind.
        /// </summary>
        private static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int p = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return p;
        }

        private string Url(int p = 0) => "http://127.0.0.1:" + (p == 0 ? port : p) + "/GetFichiers";

        /// <summary>
        /// CreateDirectory creates every missing level and does nothing if the folder exists, so
        /// this both makes a folder and names it.
        /// </summary>
        private string Folder(string name) => Directory.CreateDirectory(Path.Combine(dir, name)).FullName;

        private string Write(string folder, string name, string text)
        {
            // Nested names such as "portal/outbox/REL" work because Folder creates every level
            // before the file is written.
            string path = Path.Combine(Folder(folder), name);
            File.WriteAllText(path, text);
            return path;
        }

        // What LanteNo's pairing_secom answers (WindowPairingSuiteEntreprise), posted as the extension passes it on.
        private void Pair()
        {
            // A new AES key is made for each pairing. Every field except key and signature is
            // encrypted with it, and the key itself goes through the portal's RSA certificate.
            byte[] key = AesManager.GenerateKey();
            // Each '+' in the base64 text becomes a space. The key and the signature get the same
            // treatment below.
            Func<string, string> enc = s => Convert.ToBase64String(AesManager.EncryptStringToBytes_AesManaged(s, key)).Replace("+", " ");
            var json = new JObject
            {
                ["key"] = RsaSuiteEntrepriseCertificateManager.Encrypt(key).Replace("+", " "),
                ["osversion"] = enc("Unix 1.0"),
                ["username"] = enc("user"),
                ["machinename"] = enc("machine"),
                ["publickey"] = enc(RsaClientCertificateManager.ExportPublicKeyBase64()),
                ["signature"] = Convert.ToBase64String(RsaClientCertificateManager.GetSignature("Unix 1.0")).Replace("+", " ")
            };
            // The pairing counts as accepted only when the portal's answer begins with "OK". Any
            // other answer fails the test here.
            Assert.StartsWith("OK", new WebClient().UploadString("http://127.0.0.1:" + port + "/Pairing", json.ToString()));
        }

        private void Settings(string url, string aller = "BAK", string facFourn = "DIRDONE")
        {
            // Lists folders as "path;filter" for the ALLER and invoice sections and as "path;type"
            // for the return section. Here rel takes REL, sdd takes "Impayés de prélèvement" and
            // tous takes every type.
            string config = Path.Combine(dir, "settings.config");
            File.WriteAllLines(config, new[]
            {
                "[FOLDERS]", Folder("aller") + ";*.*", "",
                "[FOLDERS_RETOUR]", Folder("rel") + ";REL", Folder("sdd") + ";Impayés de prélèvement", Folder("tous") + ";TOUS", "",
                "[FOLDERS_FACTURE_FOURNISSEUR]", Folder("fourn") + ";*.*", "",
                "[OTHERS]", "ACTION_AFTER_UPLOAD=" + aller, "ACTION_AFTER_FACFOURN_UPLOAD=" + facFourn,
                "FOLDER_AFTER_UPLOAD=" + Folder("aller_done"), "FOLDER_AFTER_FACFOURN_UPLOAD=" + Folder("fourn_done"), "URL=" + url
            });
            // The client does not read settings.config directly; it finds it through this file in
            // its base folder, which holds only the path.
            File.WriteAllText(Path.Combine(SuiteEntrepriseManager.baseDir, "CHEMIN_SETTINGS_CONFIG.txt"), config);
        }

        /// <summary>
        /// Lists every file below the folder, recursively, relative to it, with '/' separators,
        /// sorted so expected arrays can be compared in order. For example, dir/fourn/Factures
        /// TRAITEES/fac.pdf becomes "Factures TRAITEES/fac.pdf".
        /// </summary>
        private string[] Files(string folder) =>
            Directory.GetFiles(Path.Combine(dir, folder), "*", SearchOption.AllDirectories)
                .Select(f => f.Substring(Path.Combine(dir, folder).Length + 1).Replace('\\', '/')).OrderBy(f => f).ToArray();

        [Fact]
        public void RetourPutsEachTypeInItsFoldersAndTousRenamesExistingNamesAndGetsNothingTwice()
        {
            Pair();
            Settings(Url());
            // Three types wait on the portal. rel should take only REL and sdd only SDD_IMP, while
            // tous takes all three, LCR_IMP included.
            Write("portal/outbox/REL", "releve.txt", "releve 1");
            Write("portal/outbox/SDD_IMP", "impaye.txt", "impaye 1");
            Write("portal/outbox/LCR_IMP", "lcr.txt", "lcr 1");
            // An existing releve.txt in rel forces the received copy of the same name to be saved
            // as releve(1).txt.
            Write("rel", "releve.txt", "old");
            File.AppendAllLines(Path.Combine(dir, "settings.config"), new[] { "SCRIPT_POST_TELETRAN=TRUE" });
            string pub = Path.Combine(dir, SuiteEntrepriseManager.baseDir), args = Path.Combine(pub, "args.txt");
            // With SCRIPT_POST_TELETRAN=TRUE, the spy placed in the base folder writes the paths
            // it is given to args.txt.
            LanteNoCommandTests.PutScriptPostTeletranSpy(pub);
            try
            {
                SuiteEntrepriseManager.ExecuteSync("RETOUR");
                // The second run must bring nothing new; otherwise rel would also hold a
                // releve(2).txt.
                SuiteEntrepriseManager.ExecuteSync("RETOUR");
                // The script runs on its own, so this waits up to 100 × 200 ms = 20 s for args.txt
                // to appear.
                for (int i = 0; i < 100 && !File.Exists(args); i++)
                    Thread.Sleep(200);
            }
            finally
            {
                File.Delete("/Users/Public/LanteNo");
            }

            Assert.Equal(new[] { "releve(1).txt", "releve.txt" }, Files("rel"));
            Assert.Equal("releve 1", File.ReadAllText(Path.Combine(dir, "rel", "releve(1).txt")));
            Assert.Equal(new[] { "impaye.txt" }, Files("sdd"));
            // tous had no earlier files, so all three keep their names there.
            Assert.Equal(new[] { "impaye.txt", "lcr.txt", "releve.txt" }, Files("tous"));
            Assert.Empty(Files("portal/outbox"));
            // ScriptPostTeletran is given the file received, not the older one of the same name.
            string[] given = File.ReadAllText(args).Trim().Split('|');
            Assert.Contains(Path.Combine(dir, "rel", "releve(1).txt"), given);
            Assert.DoesNotContain(Path.Combine(dir, "rel", "releve.txt"), given);
        }

        [Theory]
        [InlineData("BAK")]
        [InlineData("DELETE")]
        [InlineData("MOVE")]
        public void AllerUploadsAndAppliesTheActionAfterUploadAndRenamesRefusedFilesToErr(string action)
        {
            // The refused file is the empty one. With BAK the sent file stays renamed with a .bak
            // ending, DELETE removes it, and MOVE takes it to aller_done.
            Pair();
            Settings(Url(), aller: action);
            Write("aller", "vir.txt", "virement");
            Write("aller", "empty.txt", "");

            SuiteEntrepriseManager.ExecuteSync("ALLER");

            Assert.Contains(Files("portal/inbox"), f => f.EndsWith("/vir.txt"));
            Assert.DoesNotContain(Files("portal/inbox"), f => f.EndsWith("/empty.txt"));
            var aller = Files("aller");
            // "empty..." sorts before "vir...", so the .ERR file is always first in the listing.
            Assert.Matches(@"^empty\.txt\..*\.ERR$", aller[0]);
            if (action == "BAK")
                Assert.Matches(@"^vir\.txt\..*\.bak$", aller[1]);
            else
                Assert.Single(aller);
            Assert.Equal(action == "MOVE" ? 1 : 0, Files("aller_done").Length);
        }

        [Theory]
        [InlineData("DIRDONE", "fourn/Factures TRAITEES/fac.pdf", "fourn/Factures en ERREUR/vide.pdf")]
        [InlineData("DELETE", null, "fourn/Factures en ERREUR/vide.pdf")]
        [InlineData("MOVE", "fourn_done/fac.pdf", "fourn_done/Factures en ERREUR/vide.pdf")]
        [InlineData("BAK", "fourn/fac.pdf", "fourn/Factures en ERREUR/vide.pdf")] // not an invoice action: the file stays
        public void FacFournUploadsAndAppliesTheActionAfterUploadAndSetsRefusedAside(string action, string done, string refused)
        {
            Pair();
            Settings(Url(), facFourn: action);
            Write("fourn", "fac.pdf", "facture");
            Write("fourn", "vide.pdf", "");

            // Runs on a background thread with a one-minute Join, so a hung sync fails the test
            // instead of blocking the run or keeping the process alive.
            var sync = new Thread(() => SuiteEntrepriseManager.ExecuteSync("FACFOURN")) { IsBackground = true };
            sync.Start();
            Assert.True(sync.Join(TimeSpan.FromMinutes(1)));

            Assert.Single(Files("portal/factures"), f => f.EndsWith("/fac.pdf"));
            var left = Files("fourn").Select(f => "fourn/" + f).Concat(Files("fourn_done").Select(f => "fourn_done/" + f));
            // The expected paths drop the null "done" entry of DELETE, so with DELETE only the
            // refused file is left. With MOVE, the refused file goes under the move folder rather
            // than under fourn.
            Assert.Equal(new[] { done, refused }.Where(f => f != null).OrderBy(f => f), left.OrderBy(f => f));
        }

        [Fact]
        public void FacFournSendsTheInvoicesBesideOneLargerThanARequest()
        {
            Pair();
            Settings(Url());
            foreach (string name in new[] { "a.pdf", "b.pdf", "c.pdf" })
                Write("fourn", name, "facture");
            // The file listed first is made larger than the 10 MB that one request takes.
            string big = GlobalSettings.GetFilesFromDirectory(Folder("fourn"))[0];
            using (var stream = File.OpenWrite(big))
                stream.SetLength(10 * 1024 * 1024 + 1);

            SuiteEntrepriseManager.ExecuteSync("FACFOURN");

            // The two other invoices still reach the portal although they come after the oversized
            // one.
            Assert.Equal(2, Files("portal/factures").Count(f => f.EndsWith(".pdf")));
            // Only top-level names are kept. The sent invoices have moved into a subfolder under
            // the default DIRDONE action, so just the big file remains.
            Assert.Equal(new[] { Path.GetFileName(big) }, Files("fourn").Where(f => !f.Contains("/")));
        }

        [Fact]
        public void TaskWithoutModeRunsTheThreeJobsInOneRun()
        {
            Pair();
            Settings(Url(), aller: "DELETE", facFourn: "DELETE");
            Write("portal/outbox/REL", "releve.txt", "releve 1");
            Write("aller", "vir.txt", "virement");
            Write("fourn", "fac.pdf", "facture");

            // A null mode runs RETOUR, ALLER and FACFOURN in one call. DELETE for both sending
            // actions lets empty folders prove the files were sent.
            SuiteEntrepriseManager.ExecuteSync(null);

            Assert.Equal(new[] { "releve.txt" }, Files("rel"));
            Assert.Empty(Files("aller"));
            Assert.Empty(Files("fourn"));
            Assert.Contains(Files("portal/inbox"), f => f.EndsWith("/vir.txt"));
            Assert.Contains(Files("portal/factures"), f => f.EndsWith("/fac.pdf"));
        }

        [Fact]
        public void AClientThePortalDoesNotKnowGetsNothingAndKeepsItsFiles()
        {
            // Pair is not called, so the portal has no record of this client's key.
            Settings(Url());
            Write("portal/outbox/REL", "releve.txt", "releve 1");
            Write("aller", "vir.txt", "virement");
            Write("fourn", "fac.pdf", "facture");

            SuiteEntrepriseManager.ExecuteSync(null);

            Assert.Empty(Files("rel"));
            Assert.Equal(new[] { "vir.txt" }, Files("aller"));
            Assert.Equal(new[] { "fac.pdf" }, Files("fourn"));
            // The statement stays in the portal outbox, so it would still be delivered once the
            // client pairs.
            Assert.Equal(new[] { "REL/releve.txt" }, Files("portal/outbox"));
            Assert.Empty(Files("portal/inbox").Concat(Files("portal/factures")));
        }

        [Fact]
        public void AnAnswerWhoseSignatureDoesNotMatchItsDataIsNotSaved()
        {
            Pair();
            // Passes the request on to the stand-in and changes one character of the signature of its answer.
            int relay = FreePort();
            // A relay on a second free port sits between client and portal, and settings point the
            // client at it.
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + relay + "/");
            listener.Start();
            new Thread(() =>
            {
                // GetContext is called once, so the relay serves a single request: the RETOUR call
                // of this test.
                var ctx = listener.GetContext();
                string body = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                var answer = (ResponseHttpFichiersRetourSync)ZipManager.DeserializeToObject(new WebClient().UploadString(Url(), body));
                // The first character is swapped between 'A' and 'B' ('A' becomes "B", anything
                // else becomes "A"), so the signature always differs from the one the portal made.
                // For example, "Qx3..." becomes "Ax3...".
                answer.SignatureSeo = (answer.SignatureSeo[0] == 'A' ? "B" : "A") + answer.SignatureSeo.Substring(1);
                byte[] bytes = System.Text.Encoding.UTF8.GetBytes(ZipManager.SerializeToString(answer));
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }) { IsBackground = true }.Start();
            Settings(Url(relay));
            Write("portal/outbox/REL", "releve.txt", "releve 1");

            SuiteEntrepriseManager.ExecuteSync("RETOUR");
            listener.Close();

            // Neither rel nor tous receives the statement when the signature check fails.
            Assert.Empty(Files("rel"));
            Assert.Empty(Files("tous"));
        }
    }
}
