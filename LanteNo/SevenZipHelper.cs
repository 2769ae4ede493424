using System.IO;
using System.IO.Compression;

namespace LanteNo
{
    /// <summary>
    /// Split zip archives, named as 7-Zip names its volumes (x.zip.001, x.zip.002, ...).
    /// </summary>
    public static class SevenZipHelper
    {
        /// <summary>
        /// Zips the files (each under its file name) into one archive and writes it cut into
        /// consecutive volumes of volumeSizeKb * 1000 bytes: zipPath.001, zipPath.002, ...
        /// </summary>
        public static void CreateSplitZip(string zipPath, string[] files, int volumeSizeKb)
        {
            using (MemoryStream zipStream = new MemoryStream())
            {
                using (ZipArchive archive = new ZipArchive(zipStream, ZipArchiveMode.Create, true))
                {
                    foreach (string f in files)
                        archive.CreateEntryFromFile(f, Path.GetFileName(f));
                }

                byte[] bytes = zipStream.ToArray();
                int volumeSize = volumeSizeKb * 1000;
                for (int i = 0; i * volumeSize < bytes.Length; i++)
                {
                    using (FileStream volume = File.Create(zipPath + "." + (i + 1).ToString("000")))
                        volume.Write(bytes, i * volumeSize, System.Math.Min(volumeSize, bytes.Length - i * volumeSize));
                }
            }
        }
    }
}
