using System;
using System.IO;

namespace LanteNoDll.Models
{
    /// <summary>
    /// Class representing a Sync path as string objects
    /// </summary>
    public class InfoFolder
    {
        public string Path { get; set; }
        public string Name { get; set; }
        public int NbFiles { get; set; }
        public string Pattern { get; set; }

        public InfoFolder(string lineConfig)
        {
            string[] folderPaths = lineConfig.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

            if (!Directory.Exists(folderPaths[0]))
            {
                throw new Exception("Invalid folder path");
            }

            Path = folderPaths[0];
            Name = System.IO.Path.GetFileName(Path);
            Pattern = folderPaths.Length > 1 ? folderPaths[1] : "*.*";
            NbFiles = GlobalSettings.GetNewFilesFromDirectory(Path, Pattern);
        }

        public InfoFolder(string name, string path, int nb, string pattern = "*.*")
        {
            Path = path;
            Name = name;
            NbFiles = nb;
            Pattern = pattern;
        }
    }
}
