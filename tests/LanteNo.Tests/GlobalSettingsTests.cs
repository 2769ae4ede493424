/*
 * Checks GlobalSettings' static state against its settings file and its folder scan: each test
 * sets the static fields itself, then calls UpdateConfigFile, ReadConfigFile or
 * GetFilesFromDirectory. The fields and CONFIG_FILE are shared statics, so the assembly attribute
 * below turns off parallel runs and no two tests rewrite them at once. The round-trip test writes
 * every section, scrambles the fields, reads the file back and expects the written values, less a
 * folder missing from disk.
 */
using System.Collections.Generic;
using System.IO;
using LanteNoDll;
using LanteNoDll.Models;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LanteNo.Tests
{
    public class GlobalSettingsTests
    {
        /// <summary>
        /// A random name under the temp folder's lanteno-tests gives each call a fresh, empty
        /// folder; nothing in this class deletes it afterwards.
        /// </summary>
        private static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "lanteno-tests", Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void SettingsFileKeepsFoldersAndOthersAndDropsMissingFolders()
        {
            string dir = NewFolder();
            // aller, fourn and client are created so they exist when read back; retour is only a
            // path and is never created, yet it is expected back below, so return folders are kept
            // whether or not they exist.
            string aller = Directory.CreateDirectory(Path.Combine(dir, "aller")).FullName;
            string fourn = Directory.CreateDirectory(Path.Combine(dir, "fourn")).FullName;
            string client = Directory.CreateDirectory(Path.Combine(dir, "client")).FullName;
            string retour = Path.Combine(dir, "retour");
            // Pointing CONFIG_FILE into the test's folder makes the write and both reads use this
            // test's own file.
            GlobalSettings.CONFIG_FILE = Path.Combine(dir, "settings.config");

            // "gone" is never created, and only "aller" is expected after the read, so a sending
            // folder missing from disk is dropped; the "*.txt" pattern must survive the round
            // trip.
            GlobalSettings.folders = new List<InfoFolder>
            {
                new InfoFolder("aller", aller, 0, "*.txt"),
                new InfoFolder("gone", Path.Combine(dir, "gone"), 0)
            };
            GlobalSettings.foldersRetour = new List<InfoFolderRetour> { new InfoFolderRetour(retour, "REL") };
            GlobalSettings.foldersFacFourn = new List<InfoFolder> { new InfoFolder("fourn", fourn, 0) };
            GlobalSettings.foldersFacClient = new List<InfoFolder> { new InfoFolder("client", client, 0) };
            GlobalSettings.actionAfterUpload = "MOVE";
            GlobalSettings.folderAfterUpload = Path.Combine(dir, "done");
            GlobalSettings.actionAfterUploadFacFourn = "DELETE";
            GlobalSettings.isFactureEnabled = true;
            GlobalSettings.UrlServerSeo = "http://127.0.0.1:8080/GetFichiers";
            GlobalSettings.EmailUserSeo = "me@example";
            GlobalSettings.DateCreationAppairage = "16/12/2026 10:00:00";
            GlobalSettings.LancerScriptPostTeletran = true;
            GlobalSettings.skipExtensions = new List<string> { ".tmp" };
            GlobalSettings.UrlProxy = "proxy.example";
            GlobalSettings.PortProxy = "3128";
            GlobalSettings.UpdateConfigFile();

            // Each field set between the write and the read differs from what was written, so each
            // assertion below can only pass if ReadConfigFile restored that value from the file.
            GlobalSettings.actionAfterUpload = "BAK";
            GlobalSettings.isFactureEnabled = false;
            GlobalSettings.UrlServerSeo = null;
            GlobalSettings.LancerScriptPostTeletran = false;
            GlobalSettings.skipExtensions = new List<string>();
            GlobalSettings.UrlProxy = GlobalSettings.PortProxy = null;
            GlobalSettings.ReadConfigFile();

            // Assert.Single fails if the folder "gone" came back from the file.
            var kept = Assert.Single(GlobalSettings.folders);
            Assert.Equal(aller, kept.Path);
            Assert.Equal("*.txt", kept.Pattern);
            var ret = Assert.Single(GlobalSettings.foldersRetour);
            Assert.Equal(retour, ret.FolderPath);
            Assert.Equal("REL", ret.TypeFichier);
            Assert.Equal(fourn, Assert.Single(GlobalSettings.foldersFacFourn).Path);
            Assert.Equal(client, Assert.Single(GlobalSettings.foldersFacClient).Path);
            Assert.Equal("MOVE", GlobalSettings.actionAfterUpload);
            Assert.Equal(Path.Combine(dir, "done"), GlobalSettings.folderAfterUpload);
            Assert.Equal("DELETE", GlobalSettings.actionAfterUploadFacFourn);
            Assert.True(GlobalSettings.isFactureEnabled);
            Assert.Equal("http://127.0.0.1:8080/GetFichiers", GlobalSettings.UrlServerSeo);
            Assert.True(GlobalSettings.LancerScriptPostTeletran);
            Assert.Equal(new[] { ".tmp" }, GlobalSettings.skipExtensions);
            Assert.Equal("proxy.example", GlobalSettings.UrlProxy);
            Assert.Equal("3128", GlobalSettings.PortProxy);

            // A file that no longer holds the pairing (unpairing_secom) forgets the one read before.
            File.WriteAllLines(GlobalSettings.CONFIG_FILE, new[] { "[OTHERS]", "ACTION_AFTER_UPLOAD=BAK" });
            // The pairing values were set by the previous read, so they become null here only if
            // ReadConfigFile clears them when their keys are absent.
            GlobalSettings.ReadConfigFile();
            Assert.Null(GlobalSettings.UrlServerSeo);
            Assert.Null(GlobalSettings.EmailUserSeo);
            Assert.Null(GlobalSettings.DateCreationAppairage);
        }

        [Fact]
        public void FilesFromDirectorySkipInvalidAndSkippedExtensionsAndFollowThePattern()
        {
            string dir = NewFolder();
            // Two text files whose extensions differ in case, c.bak, d.zip, e.tmp (skipped through
            // the list set below) and f.csv.
            foreach (string name in new[] { "a.txt", "b.TXT", "c.bak", "d.zip", "e.tmp", "f.csv" })
                File.WriteAllText(Path.Combine(dir, name), "x");
            GlobalSettings.skipExtensions = new List<string> { ".tmp" };

            var all = GlobalSettings.GetFilesFromDirectory(dir);
            // Sorted because the order in which the folder lists its files is not fixed.
            all.Sort();
            // Without a pattern only a.txt, b.TXT and f.csv come back: e.tmp is left out through
            // skipExtensions, c.bak and d.zip by GetFilesFromDirectory itself.
            Assert.Equal(new[] { "a.txt", "b.TXT", "f.csv" }, all.ConvertAll(Path.GetFileName));

            var txt = GlobalSettings.GetFilesFromDirectory(dir, "*.TXT");
            txt.Sort();
            // The pattern "*.TXT" also matches a.txt, so it is expected to match without regard to
            // case.
            Assert.Equal(new[] { "a.txt", "b.TXT" }, txt.ConvertAll(Path.GetFileName));

            // A folder that does not exist gives an empty list, not an exception.
            Assert.Empty(GlobalSettings.GetFilesFromDirectory(Path.Combine(dir, "missing")));
        }
    }
}
