/*
 * Turns serializable objects into Base64 text and back through BinaryFormatter. It also compresses
 * and decompresses raw Deflate data, with no zlib or gzip header. Objects passed to
 * SerializeToString must be marked [Serializable], as FichierRetourSync and
 * ResponseHttpFichiersRetourSync are.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Runtime.Serialization;

namespace LanteNoDll
{
    public class ZipManager
    {
        public static string SerializeToString(object obj)
        {
            if (obj == null)
            {
                return null;
            }

            IFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            using (MemoryStream streamOut = new MemoryStream())
            {
                formatter.Serialize(streamOut, obj);
                // ToArray copies the whole written buffer, whatever the stream position.
                return Convert.ToBase64String(streamOut.ToArray());
            }
        }

        public static object DeserializeToObject(string str)
        {
            if (str == null)
            {
                return null;
            }

            // Invalid Base64 throws FormatException before any deserialization.
            MemoryStream msIn = new MemoryStream(Convert.FromBase64String(str));

            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            object obj = formatter.Deserialize(msIn);
            msIn.Dispose();

            return obj;
        }

        /// <summary>
        /// Returns a stream rewound to position 0. The caller owns it and must dispose it.
        /// </summary>
        public static MemoryStream Decompress(byte[] data)
        {
            MemoryStream streamOut = new MemoryStream();

            using (MemoryStream streamIn = new MemoryStream(data))
            {
                using (DeflateStream decompressStream = new DeflateStream(streamIn, CompressionMode.Decompress))
                {
                    decompressStream.CopyTo(streamOut);
                    decompressStream.Close();
                    streamOut.Position = 0;

                    return streamOut;
                }
            }
        }

        /// <summary>
        /// Reads inputStream from its current position, so the caller must rewind it first.
        /// </summary>
        public static byte[] Compress(MemoryStream inputStream)
        {
            using (MemoryStream streamOut = new MemoryStream())
            {
                using (DeflateStream compressStream = new DeflateStream(streamOut, CompressionMode.Compress))
                {
                    inputStream.CopyTo(compressStream);
                    // Closing flushes the last compressed block into streamOut. Without it,
                    // ToArray would return truncated data. ToArray still works on the closed
                    // MemoryStream.
                    compressStream.Close();

                    return streamOut.ToArray();
                }
            }
        }
    }
}
