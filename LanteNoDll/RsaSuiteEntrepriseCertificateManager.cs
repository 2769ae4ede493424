/*
 * Encrypts and verifies with the public key of a .cer file. Decrypts and signs with the private
 * key of a certificate from the LocalMachine store. The store lookup in Decrypt and Sign takes the
 * first certificate that has a private key, an issuer containing "TURBO SA ROOT" and a subject
 * containing "LANTENO". Both names are compared after ToUpper. Two GetHash256 overloads return
 * SHA-256 digests as Base64.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace LanteNoDll
{
    public class RsaSuiteEntrepriseCertificateManager
    {
        private const string XmlDsigRsaSha512 = "http://www.w3.org/2001/04/xmldsig-more#rsa-sha512";

        /// <summary>
        /// Defaults to Security/PublicKeyLanteNoSeo.cer under the application base directory. The
        /// callers here never pass another path.
        /// </summary>
        private static X509Certificate2 GetCertificatSeo(string CheminCertificat = null)
        {
            string certificatePath = AppDomain.CurrentDomain.BaseDirectory;

            string publicKeyPath = CheminCertificat == null ? Path.Combine(certificatePath, "Security/PublicKeyLanteNoSeo.cer") : CheminCertificat;

            if (!File.Exists(publicKeyPath))
            {
                throw new Exception("Certificat PublicKeyLanteNoSeo non trouvé : " + publicKeyPath + " invalid path");
            }

            return new X509Certificate2(publicKeyPath);
        }

        public static string Encrypt(string strDataToEncrypt)
        {
            return Encrypt(Encoding.UTF8.GetBytes(strDataToEncrypt));
        }

        public static string Encrypt(byte[] dataToEncrypt)
        {
            X509Certificate2 certSeo = GetCertificatSeo();
            // The cast throws InvalidCastException if the certificate key is not an
            // RSACryptoServiceProvider.
            RSACryptoServiceProvider csp = (RSACryptoServiceProvider)certSeo.PublicKey.Key;

            // true selects OAEP padding with SHA-1. The plaintext can then be at most the modulus
            // length in bytes minus 42, e.g. 256 − 42 = 214 bytes for a 2048-bit key.
            return Convert.ToBase64String(csp.Encrypt(dataToEncrypt, true));
        }

        /// <summary>
        /// On any failure, including a missing certificate, it returns null and puts the message
        /// plus stack trace in err. err is left untouched on success.
        /// </summary>
        public static byte[] Decrypt(string strDataToDecrypt, ref string err)
        {
            try
            {
                X509Store store = new X509Store(StoreLocation.LocalMachine);
                store.Open(OpenFlags.ReadOnly);

                X509Certificate2 certSeo = null;
                foreach (X509Certificate2 c in store.Certificates)
                {
                    if (c.HasPrivateKey && c.IssuerName.Name.ToUpper().Contains("TURBO SA ROOT") && c.SubjectName.Name.ToUpper().Contains("LANTENO"))
                    {
                        certSeo = c;
                        break;
                    }
                }
                store.Close();
                if (certSeo == null)
                {
                    throw new Exception("Certificate LANTENOSEO not found");
                }

                RSACryptoServiceProvider csp = (RSACryptoServiceProvider)certSeo.PrivateKey;

                byte[] dataToDecrypt = Convert.FromBase64String(strDataToDecrypt);
                // OAEP here must match the padding Encrypt used.
                return csp.Decrypt(dataToDecrypt, true);
            }
            catch (Exception ex)
            {
                err = ex.Message + ex.StackTrace;
                return null;
            }
        }

        /// <summary>
        /// Both arguments are Base64. The data is decoded from Base64, not encoded as UTF-8 as in
        /// RsaClientCertificateManager.VerifySignature, so signatures from the two classes are not
        /// interchangeable.
        /// </summary>
        public static bool Verify(string strDataToVerify, string strSignature)
        {
            X509Certificate2 certSeo = GetCertificatSeo();
            RSACryptoServiceProvider csp = (RSACryptoServiceProvider)certSeo.PublicKey.Key;
            byte[] dataToVerify = Convert.FromBase64String(strDataToVerify);
            byte[] signData = Convert.FromBase64String(strSignature);
            return csp.VerifyData(dataToVerify, CryptoConfig.MapNameToOID("SHA256"), signData);
        }

        /// <summary>
        /// Uses the same certificate lookup as Decrypt but lets exceptions propagate. The private
        /// parameters are exported and imported into a new provider before signing.
        /// </summary>
        public static byte[] Sign(string strDataToSign)
        {
            X509Store store = new X509Store(StoreLocation.LocalMachine);
            store.Open(OpenFlags.ReadOnly);

            X509Certificate2 certSeo = null;
            foreach (X509Certificate2 c in store.Certificates)
            {
                if (c.HasPrivateKey && c.IssuerName.Name.ToUpper().Contains("TURBO SA ROOT") && c.SubjectName.Name.ToUpper().Contains("LANTENO"))
                {
                    certSeo = c;
                    break;
                }
            }
            store.Close();
            if (certSeo == null)
            {
                throw new Exception("Certificate LANTENOSEO not found");
            }

            RSAParameters rsap = ((RSACryptoServiceProvider)certSeo.PrivateKey).ExportParameters(true);
            RSACryptoServiceProvider cp = new RSACryptoServiceProvider();
            cp.ImportParameters(rsap);

            // The input is Base64, and the decoded bytes are what gets signed.
            byte[] dataToSign = Convert.FromBase64String(strDataToSign);
            return cp.SignData(dataToSign, CryptoConfig.MapNameToOID("SHA256"));
        }

        /// <summary>
        /// Null or empty input is returned unchanged. Otherwise the 32-byte digest gives a
        /// 44-character Base64 string.
        /// </summary>
        public static string GetHash256(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return value;
            }

            SHA256 sha256 = SHA256.Create();
            return Convert.ToBase64String(sha256.ComputeHash(Encoding.UTF8.GetBytes(value)));
        }

        /// <summary>
        /// Only null is passed through. An empty array is hashed like any other value.
        /// </summary>
        public static string GetHash256(byte[] value)
        {
            if (value == null)
            {
                return null;
            }

            SHA256 sha256 = SHA256.Create();

            return Convert.ToBase64String(sha256.ComputeHash(value));
        }
    }
}
