/*
 * Describes a folder by its path, its last path segment as name, a file search pattern and a file
 * count. One constructor parses and checks a semicolon-separated config line and takes the count
 * from GlobalSettings.GetNewFilesFromDirectory. The other constructor stores the given values as
 * they are.
 */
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
            // Empty fields are dropped, so "C:\In;*.txt" gives Path "C:\In", Name "In" and Pattern
            // "*.txt". An empty line leaves no elements, and configValues[0] then throws
            // IndexOutOfRangeException.
            string[] configValues = lineConfig.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

            if (!Directory.Exists(configValues[0]))
            {
                throw new Exception("Invalid folder path");
            }

            Path = configValues[0];
            Name = System.IO.Path.GetFileName(Path);
            // Only the first two fields are read. A line with no pattern gets "*.*".
            Pattern = configValues.Length > 1 ? configValues[1] : "*.*";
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
