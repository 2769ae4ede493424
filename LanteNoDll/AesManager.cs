/*
 * Encrypts strings to AES ciphertext bytes and decrypts them back, in matching pairs built on
 * AesCryptoServiceProvider, AesManaged, RijndaelManaged and Aes.Create(), plus two helpers that
 * derive a 32-byte key with PBKDF2. Every pair runs the same pipeline. To encrypt, the text goes
 * through a StreamWriter into a CryptoStream over a MemoryStream. To decrypt, a CryptoStream over
 * the ciphertext is read back through a StreamReader. Each method sets KeySize from the key length
 * and uses a 128-bit block, leaving mode and padding at the library's CBC and PKCS7 defaults, so
 * bytes from one pair decrypt with another given the same key and IV. The AesManaged pair takes
 * only a key and uses its first 16 bytes as IV.
 */
using System;
using System.IO;
using System.Security.Cryptography;

namespace LanteNoDll
{
    /// <summary>
    /// Every member is static and builds and disposes its own algorithm object per call, so no
    /// instance is shared between calls.
    /// </summary>
    public class AesManager
    {
        /// <summary>
        /// Key must be 16, 24 or 32 bytes, because KeySize is set to Key.Length * 8 and AES accepts
        /// only 128, 192 or 256 bits; any other length makes the KeySize setter throw. IV must be
        /// 16 bytes to match the 128-bit block. An empty string is rejected the same way as null.
        /// </summary>
        public static byte[] EncryptStringToBytes_AesCryptoServiceProvider(string plainText, byte[] Key, byte[] IV)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("IV");
            }

            byte[] result;

            using (AesCryptoServiceProvider aesCryptoServiceProvider = new AesCryptoServiceProvider())
            {
                // KeySize is set before Key because changing the key size discards any key already
                // assigned; in the reverse order the algorithm would generate a new random key.
                // Example: a 32-byte key gives KeySize 256.
                aesCryptoServiceProvider.KeySize = Key.Length * 8;
                aesCryptoServiceProvider.BlockSize = 128;

                aesCryptoServiceProvider.Key = Key;
                aesCryptoServiceProvider.IV = IV;

                ICryptoTransform encryptor = aesCryptoServiceProvider.CreateEncryptor(aesCryptoServiceProvider.Key, aesCryptoServiceProvider.IV);

                using (MemoryStream ms = new MemoryStream())
                {
                    using (CryptoStream cs = new CryptoStream(ms, encryptor, CryptoStreamMode.Write))
                    {
                        using (StreamWriter sw = new StreamWriter(cs))
                        {
                            // The StreamWriter's default UTF-8 encoding turns the text into bytes,
                            // so a non-ASCII character takes more than one byte of plaintext.
                            sw.Write(plainText);
                        }
                        // ToArray runs only after the StreamWriter is disposed: disposing it
                        // flushes and closes the CryptoStream, which writes the final padded
                        // block, and reading earlier would lose that block. With PKCS7 padding the
                        // length is the UTF-8 size rounded up to the next multiple of 16, so 5
                        // bytes of text give 16 bytes and exactly 16 give 32.
                        result = ms.ToArray();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Reverses the encrypt methods and needs the same key and IV. A wrong key or truncated
        /// data usually ends in a CryptographicException when the padding is checked at the end of
        /// the stream, while a wrong IV alone only garbles the first 16 bytes of text.
        /// </summary>
        public static string DecryptStringFromBytes_AesCryptoServiceProvider(byte[] cipherText, byte[] Key, byte[] IV)
        {
            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("IV");
            }

            string plaintext = null;
            using (AesCryptoServiceProvider aesCryptoServiceProvider = new AesCryptoServiceProvider())
            {
                aesCryptoServiceProvider.KeySize = Key.Length * 8;
                aesCryptoServiceProvider.BlockSize = 128;

                aesCryptoServiceProvider.Key = Key;
                aesCryptoServiceProvider.IV = IV;

                ICryptoTransform decryptor = aesCryptoServiceProvider.CreateDecryptor(aesCryptoServiceProvider.Key, aesCryptoServiceProvider.IV);

                using (MemoryStream msDecrypt = new MemoryStream(cipherText))
                {
                    using (CryptoStream csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read))
                    {
                        using (StreamReader srDecrypt = new StreamReader(csDecrypt))
                        {
                            // ReadToEnd pulls every block through the CryptoStream, and the reader
                            // decodes the bytes as UTF-8 unless a byte-order mark says otherwise.
                            plaintext = srDecrypt.ReadToEnd();
                        }
                    }
                }
            }

            return plaintext;
        }

        /// <summary>
        /// Takes Base64 text; a null or malformed string throws from Convert.FromBase64String
        /// before any decryption starts.
        /// </summary>
        public static string DecryptStringFromBytes_AesManaged(string cipherText, byte[] Key)
        {
            byte[] cipherBytes = Convert.FromBase64String(cipherText);
            return DecryptStringFromBytes_AesManaged(cipherBytes, Key);
        }

        public static string DecryptStringFromBytes_AesManaged(byte[] cipherText, byte[] Key)
        {
            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            // The IV is a copy of the first 16 bytes of the key, so callers pass only the key;
            // every valid AES key length is at least 16 bytes, and a shorter key makes Array.Copy
            // throw.
            byte[] IV = new byte[16];
            Array.Copy(Key, IV, IV.Length);

            string plaintext = null;
            using (AesManaged aesManaged = new AesManaged())
            {
                aesManaged.KeySize = Key.Length * 8;
                aesManaged.BlockSize = 128;

                aesManaged.Key = Key;
                aesManaged.IV = IV;

                ICryptoTransform decryptor = aesManaged.CreateDecryptor(aesManaged.Key, aesManaged.IV);

                using (MemoryStream msDecrypt = new MemoryStream(cipherText))
                {
                    using (CryptoStream csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read))
                    {
                        using (StreamReader srDecrypt = new StreamReader(csDecrypt))
                        {
                            plaintext = srDecrypt.ReadToEnd();
                        }
                    }
                }
            }

            return plaintext;
        }

        /// <summary>
        /// Counterpart of DecryptStringFromBytes_AesManaged: it derives the IV from the key in the
        /// same way, so its output decrypts there with the key alone. It returns raw bytes, so a
        /// caller must Base64-encode them to use the string overload.
        /// </summary>
        public static byte[] EncryptStringToBytes_AesManaged(string plainText, byte[] Key)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            byte[] IV = new byte[16];
            Array.Copy(Key, IV, IV.Length);

            byte[] result;

            using (AesManaged aesManaged = new AesManaged())
            {
                aesManaged.KeySize = Key.Length * 8;
                aesManaged.BlockSize = 128;

                aesManaged.Key = Key;
                aesManaged.IV = IV;

                ICryptoTransform encryptor = aesManaged.CreateEncryptor(aesManaged.Key, aesManaged.IV);

                using (MemoryStream ms = new MemoryStream())
                {
                    using (CryptoStream cs = new CryptoStream(ms, encryptor, CryptoStreamMode.Write))
                    {
                        using (StreamWriter sw = new StreamWriter(cs))
                        {
                            sw.Write(plainText);
                        }
                        result = ms.ToArray();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Same steps as the AesCryptoServiceProvider pair but on RijndaelManaged. BlockSize 128 is
        /// what keeps this AES, since Rijndael also allows other block sizes that would change the
        /// IV length and the output layout.
        /// </summary>
        public static byte[] EncryptStringToBytes_RijndaelManaged(string plainText, byte[] Key, byte[] IV)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("IV");
            }

            byte[] result;

            using (RijndaelManaged rijndaelManaged = new RijndaelManaged())
            {
                rijndaelManaged.KeySize = Key.Length * 8;
                rijndaelManaged.BlockSize = 128;

                rijndaelManaged.Key = Key;
                rijndaelManaged.IV = IV;

                ICryptoTransform encryptor = rijndaelManaged.CreateEncryptor(rijndaelManaged.Key, rijndaelManaged.IV);

                using (MemoryStream ms = new MemoryStream())
                {
                    using (CryptoStream cs = new CryptoStream(ms, encryptor, CryptoStreamMode.Write))
                    {
                        using (StreamWriter sw = new StreamWriter(cs))
                        {
                            sw.Write(plainText);
                        }
                        result = ms.ToArray();
                    }
                }
            }
            return result;
        }

        public static string DecryptStringFromBytes_RijndaelManaged(byte[] cipherText, byte[] Key, byte[] IV)
        {
            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("IV");
            }

            string plaintext = null;
            using (RijndaelManaged rijndaelManaged = new RijndaelManaged())
            {
                rijndaelManaged.KeySize = Key.Length * 8;
                rijndaelManaged.BlockSize = 128;

                rijndaelManaged.Key = Key;
                rijndaelManaged.IV = IV;

                ICryptoTransform decryptor = rijndaelManaged.CreateDecryptor(rijndaelManaged.Key, rijndaelManaged.IV);

                using (MemoryStream msDecrypt = new MemoryStream(cipherText))
                {
                    using (CryptoStream csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read))
                    {
                        using (StreamReader srDecrypt = new StreamReader(csDecrypt))
                        {
                            plaintext = srDecrypt.ReadToEnd();
                        }
                    }
                }
            }

            return plaintext;
        }

        /// <summary>
        /// Aes.Create() returns the platform's default AES implementation; the remaining steps
        /// match the other encrypt methods.
        /// </summary>
        public static byte[] EncryptStringToBytes_Aes(string plainText, byte[] Key, byte[] IV)
        {
            if (plainText == null || plainText.Length <= 0)
            {
                throw new ArgumentNullException("plainText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("IV");
            }

            byte[] result;

            using (Aes aes = Aes.Create())
            {
                aes.KeySize = Key.Length * 8;
                aes.BlockSize = 128;

                aes.Key = Key;
                aes.IV = IV;

                ICryptoTransform encryptor = aes.CreateEncryptor(Key, IV);

                using (MemoryStream ms = new MemoryStream())
                {
                    using (CryptoStream cs = new CryptoStream(ms, encryptor, CryptoStreamMode.Write))
                    {
                        using (StreamWriter sw = new StreamWriter(cs))
                        {
                            sw.Write(plainText);
                        }
                        result = ms.ToArray();
                    }
                }
            }
            return result;
        }

        public static string DecryptStringFromBytes_Aes(byte[] cipherText, byte[] Key, byte[] IV)
        {
            if (cipherText == null || cipherText.Length == 0)
            {
                throw new ArgumentNullException("cipherText");
            }

            if (Key == null || Key.Length == 0)
            {
                throw new ArgumentNullException("Key");
            }

            if (IV == null || IV.Length == 0)
            {
                throw new ArgumentNullException("IV");
            }

            string plaintext = null;
            using (Aes aes = Aes.Create())
            {
                aes.KeySize = Key.Length * 8;
                aes.BlockSize = 128;

                aes.Key = Key;
                aes.IV = IV;

                ICryptoTransform decryptor = aes.CreateDecryptor(aes.Key, aes.IV);

                using (MemoryStream msDecrypt = new MemoryStream(cipherText))
                {
                    using (CryptoStream csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read))
                    {
                        using (StreamReader srDecrypt = new StreamReader(csDecrypt))
                        {
                            plaintext = srDecrypt.ReadToEnd();
                        }
                    }
                }
            }

            return plaintext;
        }

        /// <summary>
        /// Derives a 32-byte key, sized for AES-256, with PBKDF2 from a fixed passphrase and a
        /// fresh random 24-byte salt over 100 iterations. The salt is not returned, so the same key
        /// cannot be derived again and callers must keep the returned bytes.
        /// </summary>
        public static byte[] GenerateKey()
        {
            byte[] salt = new byte[24];

            using (RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider())
            {
                rng.GetBytes(salt);
            }

            string PASS_PHRASE = "PASS_PHRASE_PLACEHOLDER";
            Rfc2898DeriveBytes DeriveBytes = new Rfc2898DeriveBytes(PASS_PHRASE, salt, 100);
            return DeriveBytes.GetBytes(32);
        }

        /// <summary>
        /// Both values come from one Rfc2898DeriveBytes stream, whose successive GetBytes calls
        /// continue where the last stopped. The first 16 bytes become the IV and the next 32 the
        /// key, so the two differ, and swapping the calls would swap which bytes land where. As in
        /// the other overload, the random salt is discarded.
        /// </summary>
        public static byte[] GenerateKey(out byte[] iv)
        {
            byte[] salt = new byte[24];

            using (RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider())
            {
                rng.GetBytes(salt);
            }

            string PASS_PHRASE = "PASS_PHRASE_PLACEHOLDER";
            Rfc2898DeriveBytes DeriveBytes = new Rfc2898DeriveBytes(PASS_PHRASE, salt, 100);
            iv = DeriveBytes.GetBytes(16);

            return DeriveBytes.GetBytes(32);
        }
    }
}
