using System;
using System.IO;
using System.Security.Cryptography;

namespace LanteNoDll
{
    public class AesManager
    {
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

            using (AesCryptoServiceProvider AesCryptoServiceProvider = new AesCryptoServiceProvider())
            {
                AesCryptoServiceProvider.KeySize = Key.Length * 8;
                AesCryptoServiceProvider.BlockSize = 128;

                AesCryptoServiceProvider.Key = Key;
                AesCryptoServiceProvider.IV = IV;

                ICryptoTransform encryptor = AesCryptoServiceProvider.CreateEncryptor(AesCryptoServiceProvider.Key, AesCryptoServiceProvider.IV);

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
            using (AesCryptoServiceProvider AesCryptoServiceProvider = new AesCryptoServiceProvider())
            {
                AesCryptoServiceProvider.KeySize = Key.Length * 8;
                AesCryptoServiceProvider.BlockSize = 128;

                AesCryptoServiceProvider.Key = Key;
                AesCryptoServiceProvider.IV = IV;

                ICryptoTransform decryptor = AesCryptoServiceProvider.CreateDecryptor(AesCryptoServiceProvider.Key, AesCryptoServiceProvider.IV);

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

            byte[] IV = new byte[16];
            Array.Copy(Key, IV, IV.Length);

            string plaintext = null;
            using (AesManaged AesManaged = new AesManaged())
            {
                AesManaged.KeySize = Key.Length * 8;
                AesManaged.BlockSize = 128;

                AesManaged.Key = Key;
                AesManaged.IV = IV;

                ICryptoTransform decryptor = AesManaged.CreateDecryptor(AesManaged.Key, AesManaged.IV);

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

            using (AesManaged AesManaged = new AesManaged())
            {
                AesManaged.KeySize = Key.Length * 8;
                AesManaged.BlockSize = 128;

                AesManaged.Key = Key;
                AesManaged.IV = IV;

                ICryptoTransform encryptor = AesManaged.CreateEncryptor(AesManaged.Key, AesManaged.IV);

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

            using (RijndaelManaged RijndaelManaged = new RijndaelManaged())
            {
                RijndaelManaged.KeySize = Key.Length * 8;
                RijndaelManaged.BlockSize = 128;

                RijndaelManaged.Key = Key;
                RijndaelManaged.IV = IV;

                ICryptoTransform encryptor = RijndaelManaged.CreateEncryptor(RijndaelManaged.Key, RijndaelManaged.IV);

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
            using (RijndaelManaged RijndaelManaged = new RijndaelManaged())
            {
                RijndaelManaged.KeySize = Key.Length * 8;
                RijndaelManaged.BlockSize = 128;

                RijndaelManaged.Key = Key;
                RijndaelManaged.IV = IV;

                ICryptoTransform decryptor = RijndaelManaged.CreateDecryptor(RijndaelManaged.Key, RijndaelManaged.IV);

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
