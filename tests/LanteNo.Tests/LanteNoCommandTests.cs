/*
 * Runs LanteNo.exe end to end for each command and checks both its answers and what it leaves on
 * disk: settings.config, the zips folder, PathFiles.txt, renamed or moved files, the spy's
 * args.txt and the logs. The constructor makes a fresh folder per test and Dispose removes it;
 * Settings writes the settings file before Run starts the process, so every run reads only what
 * the test wrote. Tests that open windows pass a whileRunning action that drives the X helper.
 * zip_files and transfer keep state between processes on disk, so transfer is repeated until
 * isFinished and then finds no zip.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using Newtonsoft.Json.Linq;
using Portal;
using Xunit;

namespace LanteNo.Tests
{
    // LanteNo.exe's commands, each started as the browser extension starts it: mono LanteNo.exe with one framed JSON
    // message (4-byte little-endian length, then UTF-8) on stdin, the framed answers read back from stdout. Each test
    // works in a folder of its own: the working directory (which holds the fixed folder "C:\Users\Public\LanteNo"
    // and "zips"), HOME, XDG_DATA_HOME (settings.config) and TMPDIR. Windows are found and clicked on the xvfb display.
    public class LanteNoCommandTests : IDisposable
    {
        /// <summary>
        /// Computed once for the whole class; every test reads LanteNo.exe, its certificate and its
        /// installer from there.
        /// </summary>
        private static readonly string ExeDir = FindExeDir();
        private readonly string dir = Path.Combine(Path.GetTempPath(), "lanteno-tests", Path.GetRandomFileName());
        private string Work => Path.Combine(dir, "work");
        /// <summary>
        /// On Unix the Windows path is not rooted, so Combine makes it a single child folder of
        /// Work whose name holds the colon and backslashes; with Work as LanteNo's working
        /// directory, that is where its PathFiles.txt is looked for.
        /// </summary>
        private string Pub => Path.Combine(Work, @"C:\Users\Public\LanteNo");
        /// <summary>
        /// Mono places LocalApplicationData under XDG_DATA_HOME, which Run sets to dir/data, so
        /// this is the file LanteNo reads and writes.
        /// </summary>
        private string SettingsFile => Path.Combine(dir, "data", "LanteNo", "settings.config");

        public LanteNoCommandTests()
        {
            // The settings folder is made here so that Settings can write its file before any run.
            foreach (string d in new[] { Work, Path.Combine(dir, "home"), Path.Combine(dir, "tmp"), Path.GetDirectoryName(SettingsFile) })
                Directory.CreateDirectory(d);
        }

        public void Dispose()
        {
            // A failed delete is ignored, leaving the folder in the temp directory rather than
            // failing the test.
            try { Directory.Delete(dir, true); } catch (IOException) { }
        }

        // LanteNo's own output folder: the test's output path with the test project's folder replaced by LanteNo's.
        private static string FindExeDir()
        {
            // Trimming the slash makes Name the last folder: for
            // .../LanteNo.Tests/bin/Debug/net472/ Name is net472 and Parent.Name is Debug, giving
            // .../LanteNo/bin/Debug/net472.
            var bin = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/'));
            var root = bin;
            // If no ancestor holds LanteNo.sln, root becomes null and the loop throws.
            while (!File.Exists(Path.Combine(root.FullName, "LanteNo.sln")))
                root = root.Parent;
            return Path.Combine(root.FullName, "LanteNo", "bin", bin.Parent.Name, bin.Name);
        }

        private string Folder(string name, params string[] files)
        {
            string path = Directory.CreateDirectory(Path.Combine(dir, name)).FullName;
            // Each file's content is its own name, so "a.txt" holds the five bytes "a.txt".
            foreach (string f in files)
                File.WriteAllText(Path.Combine(path, f), f);
            return path;
        }

        private void Settings(params string[] lines) => File.WriteAllLines(SettingsFile, lines);

        private string[] SettingsLines => File.ReadAllLines(SettingsFile);

        /// <summary>
        /// Nothing is escaped: text must be a plain command, and more, when given, starts with a
        /// comma, as in Frame("x", ",\"files\":\"a\"") giving {"text":"x","files":"a"}.
        /// </summary>
        private static string Frame(string text, string more = "") => "{\"text\":\"" + text + "\"" + more + "}";

        // Starts LanteNo.exe with the message (none: empty stdin) and returns its framed answers; whileRunning acts on
        // its windows.
        private List<JObject> Run(string message, Action whileRunning = null, params string[] args)
        {
            // Each argument is quoted, so a folder path with spaces reaches LanteNo as one
            // argument.
            var psi = new ProcessStartInfo("mono", string.Join(" ", new[] { Path.Combine(ExeDir, "LanteNo.exe") }.Concat(args).Select(a => "\"" + a + "\"")))
            {
                WorkingDirectory = Work,
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true
            };
            // HOME, XDG_DATA_HOME and TMPDIR point into the test's folder, so settings and
            // temporary copies, such as the installer in the update test, land where the test
            // looks.
            psi.EnvironmentVariables["HOME"] = Path.Combine(dir, "home");
            psi.EnvironmentVariables["XDG_DATA_HOME"] = Path.Combine(dir, "data");
            psi.EnvironmentVariables["TMPDIR"] = Path.Combine(dir, "tmp");
            // Without MONO_IOMAP, Mono takes the backslashes and colon of the Windows paths
            // literally, which is what Pub relies on.
            psi.EnvironmentVariables.Remove("MONO_IOMAP");
            var output = new MemoryStream();
            using (Process p = Process.Start(psi))
            {
                // Reading stdout starts before stdin is written and before the wait, so LanteNo
                // cannot block on a full stdout pipe while the test waits for it to exit.
                var reading = p.StandardOutput.BaseStream.CopyToAsync(output);
                if (message != null)
                {
                    byte[] body = Encoding.UTF8.GetBytes(message);
                    // The prefix counts bytes of the UTF-8 body, not characters: "é" counts 2.
                    // GetBytes gives little-endian order on little-endian hosts such as x86.
                    p.StandardInput.BaseStream.Write(BitConverter.GetBytes(body.Length), 0, 4);
                    p.StandardInput.BaseStream.Write(body, 0, body.Length);
                }
                // Closing stdin ends the input; with no message LanteNo reads an empty stdin and
                // takes its command from the arguments.
                p.StandardInput.Close();
                try
                {
                    whileRunning?.Invoke();
                }
                finally
                {
                    // The finally waits for LanteNo, or kills it after 120 s, even when
                    // whileRunning throws, for example when Find gives up on a window.
                    if (!p.WaitForExit(120000))
                        p.Kill();
                }
                // Waits until the copy has stored everything LanteNo wrote before the frames are
                // parsed.
                reading.Wait();
            }
            var answers = new List<JObject>();
            byte[] bytes = output.ToArray();
            // Each step jumps over a 4-byte length and its body: answers of 10 and 20 bytes are
            // read at i = 0 and i = 14, and the loop stops at 38.
            for (int i = 0; i + 4 <= bytes.Length; i += 4 + BitConverter.ToInt32(bytes, i))
            {
                int n = BitConverter.ToInt32(bytes, i);
                // A negative length, or a body that runs past the end, ends the parse, so a
                // truncated last answer is dropped instead of throwing.
                if (n < 0 || i + 4 + n > bytes.Length)
                    break;
                answers.Add(JObject.Parse(Encoding.UTF8.GetString(bytes, i + 4, n)));
            }
            return answers;
        }

        /// <summary>
        /// Single throws unless exactly one answer came back; its "data" field is returned as a
        /// string.
        /// </summary>
        private string Answer(string message, Action whileRunning = null, params string[] args) =>
            (string)Run(message, whileRunning, args).Single()["data"];

        [Theory]
        [InlineData("version", null)]
        [InlineData("test", "OK")]
        [InlineData("exit", "EXIT")]
        [InlineData("no_such_command", "INVALID COMMAND")]
        [InlineData("", "")]
        public void SimpleCommandsAnswer(string cmd, string expected)
        {
            // The expected version is read from LanteNo.exe itself, so the test needs no change
            // when the version does.
            expected = expected ?? AssemblyName.GetAssemblyName(Path.Combine(ExeDir, "LanteNo.exe")).Version.ToString();
            Assert.Equal(expected, Answer(Frame(cmd)));
        }

        [Fact]
        public void NewFilesCountsTheFilesToSendOfTheSettingsOrOfTheFoldersArgument()
        {
            // Of the four files only two are counted; old.bak and x.exe are left out.
            Settings("[FOLDERS]", Folder("out", "a.txt", "b.csv", "old.bak", "x.exe") + ";*.*");
            Assert.Equal("2", Answer(Frame("new_files")));
            // The count is also written into the settings file as NEWFILES.
            Assert.Contains("NEWFILES=2", SettingsLines);

            // No message: the command and the folder come from the arguments, and only the folder
            // given there, holding c.txt, is counted.
            Assert.Equal("1", Answer(null, null, "cmd=new_files", "folders=" + Folder("other", "c.txt")));
        }

        [Fact]
        public void InvoiceCommandsCountTheInvoicesAndEnableInvoices()
        {
            Settings("[OTHERS]", "FACTURE_ENABLED=FALSE");
            // With no invoice folder the answer is NO_FOLDER_TO_SCAN, yet FACTURE_ENABLED is
            // switched to TRUE in the file.
            Assert.Equal("NO_FOLDER_TO_SCAN", Answer(Frame("facture_fournisseur")));
            Assert.Contains("FACTURE_ENABLED=TRUE", SettingsLines);

            // Patterns decide the counts: "*.*" counts both supplier PDFs, "*.pdf" counts c1.pdf
            // but not c2.txt, so the answers are 2 and 1.
            Settings("[FOLDERS_FACTURE_FOURNISSEUR]", Folder("ff", "f1.pdf", "f2.pdf") + ";*.*", "",
                "[FOLDERS_FACTURE_CLIENT]", Folder("fc", "c1.pdf", "c2.txt") + ";*.pdf", "", "[OTHERS]", "FACTURE_ENABLED=TRUE");
            Assert.Equal("2", Answer(Frame("facture_fournisseur")));
            Assert.Equal("1", Answer(Frame("facture_client")));
        }

        [Fact]
        public void ParametrageRetourAnswersTheReturnTypesAndLastRetrieval()
        {
            Assert.Equal("NO_FOLDER", Answer(Frame("parametrage_retour")));
            // The long label is answered as REL while TOUS stays as written, the types joined by
            // ";" in the file's order; the date comes back as stored.
            Settings("[FOLDERS_RETOUR]", Folder("rel") + ";Extraits (relevés) de compte", Folder("all") + ";TOUS", "",
                "[OTHERS]", "DATE_DERNIERE_RECUPERATION=01/02/2024 10:00:00");
            JObject answer = Run(Frame("parametrage_retour")).Single();
            Assert.Equal("REL;TOUS", (string)answer["fileType"]);
            Assert.Equal("01/02/2024 10:00:00", (string)answer["dateLastRecuperation"]);
        }

        // zip_files: the window lists the files, one row is removed, "Synchroniser" writes the split zip and
        // PathFiles.txt; transfer then hands the volumes over in name order until isFinished.
        [Fact]
        public void ZipFilesThenTransferHandsOverVolumesThatRebuildTheZip()
        {
            // A fixed seed makes the bytes repeatable; random bytes barely compress, so three
            // 700000-byte files make a zip big enough for at least three volumes.
            var random = new Random(4);
            string outDir = Folder("out"), other = Folder("other");
            var contents = new Dictionary<string, byte[]>();
            foreach (var f in new[] { Tuple.Create(outDir, "big1.bin", 700000), Tuple.Create(outDir, "small.txt", 10), Tuple.Create(other, "big2.bin", 700000), Tuple.Create(other, "big3.bin", 700000) })
            {
                contents[f.Item2] = new byte[f.Item3];
                random.NextBytes(contents[f.Item2]);
                File.WriteAllBytes(Path.Combine(f.Item1, f.Item2), contents[f.Item2]);
            }
            Settings("[FOLDERS]", outDir + ";*.*", other + ";*.*");

            string answer = Answer(Frame("zip_files"), () =>
            {
                IntPtr window = X.Find("Synchronisation des fichiers");
                // The grid is taken to be the largest child of the window's only child.
                IntPtr grid = X.LargestChild(X.Children(window).Single());
                // The point is 44 pixels from the grid's right edge and y = 34 + 24 × 3 = 106, the
                // fourth row of 24-pixel rows; only the count of remaining files is checked, not
                // which one went.
                X.Click(grid, X.Width(grid) - 44, 34 + 24 * 3); // the delete icon of the fourth row
                // The pause lets the grid update before "Synchroniser" is clicked.
                Thread.Sleep(1000);
                X.Click(X.Find("Synchroniser", window), 20, 10);
            });
            Assert.Equal("OK_ZIP", answer);
            int count = Directory.GetFiles(Path.Combine(Work, "zips")).Length;
            Assert.True(count >= 3);
            var pathFiles = JObject.Parse(File.ReadAllText(Path.Combine(Pub, "PathFiles.txt")));
            // Three names are left in PathFiles.txt, one per file still listed after the row was
            // removed.
            Assert.Equal(3, pathFiles.Count);

            var volumes = new List<JObject>();
            JObject volume;
            do
            {
                // Each transfer is a new process, so which volume comes next is known only from
                // what LanteNo left on disk.
                volume = Run(Frame("transfer")).Single();
                volumes.Add(volume);
            } while (!(bool)volume["isFinished"]);
            // nbTotal counts the volumes left, this one included: with three volumes the answers
            // give 3, 2, 1.
            Assert.Equal(Enumerable.Range(1, count).Reverse(), volumes.Select(v => (int)v["nbTotal"]));
            Assert.Equal(volumes.Select(v => (string)v["filename"]).OrderBy(n => n, StringComparer.Ordinal), volumes.Select(v => (string)v["filename"]));
            Assert.EndsWith(".zip.001", (string)volumes[0]["filename"]);

            // Concatenating the decoded volumes in the order handed over must give back the whole
            // zip, so each volume is a plain slice of its bytes.
            byte[] zip = volumes.SelectMany(v => Convert.FromBase64String((string)v["fileB64"])).ToArray();
            using (var archive = new ZipArchive(new MemoryStream(zip)))
            {
                Assert.Equal(pathFiles.Properties().Select(p => p.Name).OrderBy(n => n), archive.Entries.Select(e => e.Name).OrderBy(n => n));
                foreach (ZipArchiveEntry entry in archive.Entries)
                {
                    var read = new MemoryStream();
                    entry.Open().CopyTo(read);
                    Assert.Equal(contents[entry.Name], read.ToArray());
                    // Each name maps to exactly one source path, and that source file is still in
                    // place after zipping and transferring.
                    string source = (string)pathFiles[entry.Name].Single();
                    Assert.Equal(entry.Name, Path.GetFileName(source));
                    Assert.True(File.Exists(source));
                }
            }
            // Once every volume is handed over, a further transfer finds no zip.
            Assert.Equal("ERROR_NO_ZIP_FOUND", Answer(Frame("transfer")));
        }

        // transfer_completed / transfer_failed: names reported by the extension become paths through PathFiles.txt
        // (one name may stand for files of several folders), then the after-upload action is applied.
        [Theory]
        [InlineData("BAK")]
        [InlineData("DELETE")]
        [InlineData("MOVE")]
        [InlineData("FAILED")]
        public void TransferCompletedOrFailedActsOnTheMappedFiles(string action)
        {
            // same.txt sits in a and b; kept.txt is never reported and must stay untouched.
            string a = Folder("a", "same.txt", "kept.txt"), b = Folder("b", "same.txt"), moved = Folder("moved");
            Settings("[OTHERS]", "ACTION_AFTER_UPLOAD=" + action, "FOLDER_AFTER_UPLOAD=" + moved);
            Directory.CreateDirectory(Pub);
            // One name maps to two paths, so the action must reach the file in both folders.
            File.WriteAllText(Path.Combine(Pub, "PathFiles.txt"), new JObject { ["same.txt"] = new JArray(Path.Combine(a, "same.txt"), Path.Combine(b, "same.txt")) }.ToString());

            // Here files holds the plain name, while the invoice commands below take base64 names.
            Assert.Equal("OK", Answer(Frame(action == "FAILED" ? "transfer_failed" : "transfer_completed", ",\"files\":\"same.txt\"")));

            string suffix = action == "FAILED" ? ".ERR" : ".bak";
            foreach (string folder in new[] { a, b })
            {
                Assert.False(File.Exists(Path.Combine(folder, "same.txt")));
                // BAK and FAILED rename in place, the name matching same.txt.*.bak or
                // same.txt.*.ERR; DELETE and MOVE leave nothing matching in a or b.
                Assert.Equal(action == "BAK" || action == "FAILED" ? 1 : 0, Directory.GetFiles(folder, "same.txt.*" + suffix).Length);
            }
            // Only MOVE leaves a same.txt.*.bak in the moved folder.
            Assert.Equal(action == "MOVE", Directory.GetFiles(moved, "same.txt.*.bak").Any());
            Assert.True(File.Exists(Path.Combine(a, "kept.txt")));
        }

        [Theory]
        [InlineData("transfer_facture_fourn_completed", "DIRDONE", "ff/Factures TRAITEES/inv.pdf")]
        [InlineData("transfer_facture_fourn_failed", "DIRDONE", "ff/Factures en ERREUR/inv.pdf")]
        [InlineData("transfer_facture_client_completed", "MOVE", "moved/inv.pdf")]
        [InlineData("transfer_facture_client_failed", "MOVE", "moved/Factures en ERREUR/inv.pdf")]
        [InlineData("transfer_facture_client_completed", "DELETE", null)]
        public void InvoiceTransferActsOnTheInvoice(string cmd, string action, string expected)
        {
            string ff = Folder("ff", "inv.pdf"), moved = Folder("moved");
            // Both action keys and both folders are set alike, so one setup serves the supplier
            // and the client commands.
            Settings("[OTHERS]", "ACTION_AFTER_FACFOURN_UPLOAD=" + action, "ACTION_AFTER_FACCLIENT_UPLOAD=" + action,
                "FOLDER_AFTER_FACFOURN_UPLOAD=" + moved, "FOLDER_AFTER_FACCLIENT_UPLOAD=" + moved);
            Directory.CreateDirectory(Pub);
            File.WriteAllText(Path.Combine(Pub, "PathFiles.txt"), new JObject { ["inv.pdf"] = new JArray(Path.Combine(ff, "inv.pdf")) }.ToString());

            Assert.Equal("OK", Answer(Frame(cmd, ",\"files\":\"" + Convert.ToBase64String(Encoding.UTF8.GetBytes("inv.pdf")) + "\"")));

            Assert.False(File.Exists(Path.Combine(ff, "inv.pdf")));
            // Every PDF left anywhere under the test folder is listed: DIRDONE on failure gives
            // ff/Factures en ERREUR/inv.pdf, MOVE on success gives moved/inv.pdf, DELETE gives
            // none.
            string[] left = Directory.GetFiles(dir, "*.pdf", SearchOption.AllDirectories);
            Assert.Equal(expected == null ? new string[0] : new[] { Path.Combine(dir, expected) }, left);
        }

        // An invoice that is no longer there leaves the others to their after-upload action.
        [Fact]
        public void InvoiceTransferActsOnTheOtherInvoicesWhenOneIsGone()
        {
            string ff = Folder("ff", "inv.pdf");
            Settings("[OTHERS]", "ACTION_AFTER_FACFOURN_UPLOAD=DIRDONE");
            Directory.CreateDirectory(Pub);
            // gone.pdf is in the map but never written to disk.
            File.WriteAllText(Path.Combine(Pub, "PathFiles.txt"), new JObject { ["gone.pdf"] = new JArray(Path.Combine(ff, "gone.pdf")), ["inv.pdf"] = new JArray(Path.Combine(ff, "inv.pdf")) }.ToString());
            // Each name is base64-encoded and the names are joined by ";".
            string files = string.Join(";", new[] { "gone.pdf", "inv.pdf" }.Select(n => Convert.ToBase64String(Encoding.UTF8.GetBytes(n))));

            Assert.Equal("OK", Answer(Frame("transfer_facture_fourn_completed", ",\"files\":\"" + files + "\"")));
            // inv.pdf still reaches Factures TRAITEES although gone.pdf, listed first, could not
            // be found.
            Assert.True(File.Exists(Path.Combine(ff, "Factures TRAITEES", "inv.pdf")));
        }

        [Fact]
        public void RestoreBakRemovesTheBakExtension()
        {
            string folder = Folder("out", "a.txt.bak", "b.txt");
            Settings("[FOLDERS]", folder + ";*.*");
            // a.txt.bak loses its .bak suffix; b.txt stays as it was.
            Assert.Equal("OK", Answer(Frame("restorebak")));
            Assert.Equal(new[] { "a.txt", "b.txt" }, Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(n => n));
        }

        // What ScriptPostTeletran is given is written down (args.txt) by this spy put in pub, the folder where LanteNo
        // and the service start it. Mono's process start looks for C:\Users\Public\LanteNo\ScriptPostTeletran.exe at
        // /Users/Public/LanteNo (README): the caller removes that link.
        internal static void PutScriptPostTeletranSpy(string pub)
        {
            // The spy is compiled into pub and writes its arguments, one per line, into args.txt
            // beside itself.
            string spy = Path.Combine(Directory.CreateDirectory(pub).FullName, "ScriptPostTeletran.exe");
            var compiled = new Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(new System.CodeDom.Compiler.CompilerParameters { GenerateExecutable = true, OutputAssembly = spy },
                "class Spy { static void Main(string[] a) { System.IO.File.WriteAllLines(System.AppDomain.CurrentDomain.BaseDirectory + \"/args.txt\", a); } }");
            Assert.False(compiled.Errors.HasErrors);
            Directory.CreateDirectory("/Users/Public");
            // -sfn makes /Users/Public/LanteNo a link to this test's pub, replacing an earlier
            // link instead of creating a new one inside it.
            Process.Start("ln", "-sfn \"" + Path.GetFullPath(pub) + "\" /Users/Public/LanteNo").WaitForExit();
        }

        // A message of a few hundred KB, which the pipe hands over in pieces.
        [Fact]
        public void SaveZipCopiesTheFilesByTypeAndStartsScriptPostTeletran()
        {
            string rel = Folder("rel"), all = Folder("all");
            Settings("[FOLDERS_RETOUR]", rel + ";REL", all + ";TOUS", "", "[OTHERS]", "SCRIPT_POST_TELETRAN=TRUE");
            var zip = new MemoryStream();
            // 300000 random bytes for r1.REL, stored uncompressed, make the base64 message a few
            // hundred KB.
            var content = new byte[300000];
            new Random(1).NextBytes(content);
            // leaveOpen keeps the MemoryStream usable after the archive is disposed, which writes
            // the zip's central directory.
            using (var archive = new ZipArchive(zip, ZipArchiveMode.Create, true))
                foreach (string name in new[] { "r1.REL", "r2.EXT", "i.SDD_IMP" })
                    using (Stream s = archive.CreateEntry(name, CompressionLevel.NoCompression).Open())
                        s.Write(content, 0, name == "r1.REL" ? content.Length : 10);

            PutScriptPostTeletranSpy(Pub);
            try
            {
                Assert.Equal("OK", Answer(Frame("save_zip", ",\"zip\":\"" + Convert.ToBase64String(zip.ToArray()) + "\"")));
            }
            finally
            {
                // The link is removed whatever the answer, so the next test can set its own.
                File.Delete("/Users/Public/LanteNo");
            }

            // The REL folder gets r1.REL and r2.EXT but not i.SDD_IMP; the TOUS folder gets all
            // three.
            Assert.Equal(new[] { "r1.REL", "r2.EXT" }, Directory.GetFiles(rel).Select(Path.GetFileName).OrderBy(n => n));
            Assert.Equal(new[] { "i.SDD_IMP", "r1.REL", "r2.EXT" }, Directory.GetFiles(all).Select(Path.GetFileName).OrderBy(n => n));
            Assert.Equal(content, File.ReadAllBytes(Path.Combine(rel, "r1.REL")));
            Assert.Contains(SettingsLines, l => l.StartsWith("DATE_DERNIERE_RECUPERATION="));
            // If the spy never ran, the service log is shown as the failure message.
            Assert.True(File.Exists(Path.Combine(Pub, "args.txt")), File.ReadAllText(Path.Combine(Pub, "log", "ServiceTask.log")));
            string args = File.ReadAllText(Path.Combine(Pub, "args.txt")).Trim();
            // The spy got five "|"-separated fields, one of them the full path of i.SDD_IMP copied
            // into the TOUS folder.
            Assert.Equal(5, args.Split('|').Length);
            Assert.Contains(Path.Combine(all, "i.SDD_IMP"), args.Split('|'));
        }

        // pairing_secom answers the encrypted fields that the portal stand-in decrypts and registers;
        // unpairing_secom forgets the pairing.
        [Fact]
        public void PairingAnswersFieldsThePortalAcceptsAndUnpairingForgetsIt()
        {
            JObject answer = Run(Frame("pairing_secom", ",\"url_seo\":\"http://127.0.0.1:1/GetFichiers\",\"user_seo\":\"jean@example.com\"")).Single();
            Assert.Contains("URL=http://127.0.0.1:1/GetFichiers", SettingsLines);
            Assert.Contains("EMAIL_USER_SEO=jean@example.com", SettingsLines);

            // Port 0 lets the system pick a free port, which is then released for the portal
            // server to take.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            PortalServer portal = new PortalServer(port, Path.Combine(dir, "portal")).Start();
            try
            {
                // LanteNo's answer is posted unchanged to /Pairing; the reply names the current
                // user and machine.
                string reply = new WebClient().UploadString("http://127.0.0.1:" + port + "/Pairing", answer.ToString());
                Assert.Equal("OK:" + Environment.UserName + "@" + Environment.MachineName, reply);
            }
            finally
            {
                portal.Stop();
            }

            Assert.Equal("OK", Answer(Frame("unpairing_secom")));
            // Unpairing removes the URL and EMAIL_USER_SEO lines from the file.
            Assert.DoesNotContain(SettingsLines, l => l.StartsWith("URL=") || l.StartsWith("EMAIL_USER_SEO="));
        }

        // Without the portal's certificate beside LanteNo.exe nothing can be encrypted: the window shows its button,
        // which closes it, and the answer holds no field.
        [Fact]
        public void PairingWithoutThePortalCertificateCanBeClosed()
        {
            string cer = Path.Combine(ExeDir, "Security", "PublicKeyLanteNoSeo.cer");
            // The certificate sits in the shared ExeDir, so the finally puts it back even when the
            // test fails.
            File.Move(cer, cer + ".away");
            try
            {
                JObject answer = Run(Frame("pairing_secom", ",\"url_seo\":\"http://127.0.0.1:1/GetFichiers\",\"user_seo\":\"jean@example.com\""),
                    () => X.Click(X.Find("Fermer"), 20, 10)).Single();
                // The answer is an empty object.
                Assert.False(answer.HasValues);
            }
            finally
            {
                File.Move(cer + ".away", cer);
            }
        }

        [Fact]
        public void HelpOpensTheAboutWindowAndAnswersOkOnceClosed()
        {
            // The About window is closed through WM_DELETE_WINDOW, as by its close box, and OK
            // comes back only afterwards.
            Assert.Equal("OK", Answer(Frame("help"), () => X.Close(X.Find("About"))));
        }

        [Fact]
        public void UpdateStartsACopyOfTheLocalInstallerUnlessTheVersionIsTheSame()
        {
            string version = AssemblyName.GetAssemblyName(Path.Combine(ExeDir, "LanteNo.exe")).Version.ToString();
            // The same version as LanteNo.exe's gives UPDATE_NO_AVAILABLE.
            Assert.Equal("UPDATE_NO_AVAILABLE", Answer(Frame("update", ",\"version\":\"" + version + "\"")));

            // The installer is placed in Work, LanteNo's working directory.
            File.Copy(Path.Combine(ExeDir, "LanteNoInstaller.exe"), Path.Combine(Work, "LanteNoInstaller.exe"));
            Run(Frame("update", ",\"version\":\"0.0.0.1\""));
            // Exactly one .exe must appear in the test's TMPDIR, byte for byte the installer.
            string copy = Directory.GetFiles(Path.Combine(dir, "tmp"), "*.exe").Single();
            Assert.Equal(File.ReadAllBytes(Path.Combine(Work, "LanteNoInstaller.exe")), File.ReadAllBytes(copy));
            // The log sits beside LanteNo.exe and is shared by all runs, hence Contains.
            Assert.Contains("Lancement installeur : " + copy, File.ReadAllText(Path.Combine(ExeDir, "log", "LanteNo.log")));
        }

        // Finds, clicks and closes windows of the X display (libX11, libXtst): Mono names each control's window after
        // its text.
        private static class X
        {
            private const string L = "libX11.so.6";
            [DllImport(L)] private static extern IntPtr XOpenDisplay(IntPtr name);
            [DllImport(L)] private static extern int XCloseDisplay(IntPtr d);
            [DllImport(L)] private static extern IntPtr XDefaultRootWindow(IntPtr d);
            [DllImport(L)] private static extern int XQueryTree(IntPtr d, IntPtr w, out IntPtr root, out IntPtr parent, out IntPtr children, out int n);
            [DllImport(L)] private static extern int XFetchName(IntPtr d, IntPtr w, out IntPtr name);
            [DllImport(L)] private static extern int XFree(IntPtr p);
            [DllImport(L)] private static extern int XGetGeometry(IntPtr d, IntPtr w, out IntPtr root, out int x, out int y, out int width, out int height, out int border, out int depth);
            [DllImport(L)] private static extern bool XTranslateCoordinates(IntPtr d, IntPtr src, IntPtr dst, int x, int y, out int rx, out int ry, out IntPtr child);
            [DllImport(L)] private static extern IntPtr XInternAtom(IntPtr d, string name, bool onlyIfExists);
            [DllImport(L)] private static extern int XSendEvent(IntPtr d, IntPtr w, bool propagate, IntPtr mask, long[] ev);
            [DllImport(L)] private static extern int XFlush(IntPtr d);
            [DllImport("libXtst.so.6")] private static extern int XTestFakeMotionEvent(IntPtr d, int screen, int x, int y, IntPtr delay);
            [DllImport("libXtst.so.6")] private static extern int XTestFakeButtonEvent(IntPtr d, int button, bool press, IntPtr delay);

            /// <summary>
            /// Opened once for the class; a null name makes Xlib use the DISPLAY variable.
            /// </summary>
            private static readonly IntPtr D = XOpenDisplay(IntPtr.Zero);

            public static List<IntPtr> Children(IntPtr w)
            {
                var list = new List<IntPtr>();
                // XQueryTree gives nonzero on success; the child array is copied out, then freed
                // with XFree.
                if (XQueryTree(D, w, out _, out _, out IntPtr children, out int n) != 0 && children != IntPtr.Zero)
                {
                    for (int i = 0; i < n; i++)
                        list.Add(Marshal.ReadIntPtr(children, i * IntPtr.Size));
                    XFree(children);
                }
                return list;
            }

            /// <summary>
            /// Depth first, in the order XQueryTree lists children, so the first window with that
            /// exact name is returned.
            /// </summary>
            private static IntPtr Search(IntPtr w, string name)
            {
                foreach (IntPtr c in Children(w))
                {
                    string found = null;
                    if (XFetchName(D, c, out IntPtr p) != 0 && p != IntPtr.Zero)
                    {
                        found = Marshal.PtrToStringAnsi(p);
                        XFree(p);
                    }
                    IntPtr match = found == name ? c : Search(c, name);
                    if (match != IntPtr.Zero)
                        return match;
                }
                return IntPtr.Zero;
            }

            // Waits up to 60 s for the window of that name (under `under`, else anywhere).
            public static IntPtr Find(string name, IntPtr under = default(IntPtr))
            {
                // 200 tries 300 ms apart make the 60 s.
                for (int i = 0; i < 200; i++, Thread.Sleep(300))
                {
                    IntPtr w = Search(under == IntPtr.Zero ? XDefaultRootWindow(D) : under, name);
                    if (w != IntPtr.Zero)
                    {
                        // The extra 1.5 s gives a window just found time to lay out its controls
                        // before it is clicked.
                        Thread.Sleep(1500);
                        return w;
                    }
                }
                throw new Exception("No window named " + name);
            }

            private static void Geometry(IntPtr w, out int width, out int height) => XGetGeometry(D, w, out _, out _, out _, out width, out height, out _, out _);

            public static int Width(IntPtr w)
            {
                Geometry(w, out int width, out _);
                return width;
            }

            /// <summary>
            /// Children are ordered by area, width times height; First throws when the window has
            /// none.
            /// </summary>
            public static IntPtr LargestChild(IntPtr w) => Children(w).OrderByDescending(c =>
            {
                Geometry(c, out int width, out int height);
                return width * height;
            }).First();

            public static void Click(IntPtr w, int x, int y)
            {
                // XTest moves the pointer in root coordinates, so the window-relative point is
                // translated first; screen -1 means the current screen.
                XTranslateCoordinates(D, w, XDefaultRootWindow(D), x, y, out int rx, out int ry, out _);
                XTestFakeMotionEvent(D, -1, rx, ry, IntPtr.Zero);
                XFlush(D);
                Thread.Sleep(200);
                // Button 1 is pressed and released at once, a single left click.
                XTestFakeButtonEvent(D, 1, true, IntPtr.Zero);
                XTestFakeButtonEvent(D, 1, false, IntPtr.Zero);
                XFlush(D);
            }

            // WM_DELETE_WINDOW, as a window manager sends it when the window's close box is clicked.
            public static void Close(IntPtr w)
            {
                // An XEvent as 24 longs; on 64-bit each field below takes one slot: type, serial,
                // send_event, display, then window at index 4.
                var ev = new long[24];
                ev[0] = 33; // ClientMessage
                ev[4] = (long)w;
                ev[5] = (long)XInternAtom(D, "WM_PROTOCOLS", false);
                // Format 32 tells the receiver to read the data as longs, the first being the
                // WM_DELETE_WINDOW atom.
                ev[6] = 32;
                ev[7] = (long)XInternAtom(D, "WM_DELETE_WINDOW", false);
                // With an empty event mask, X delivers the event to the client that created the
                // window.
                XSendEvent(D, w, false, IntPtr.Zero, ev);
                XFlush(D);
            }
        }
    }
}
