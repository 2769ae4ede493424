/*
 * Manages an RSA key pair in a machine-level CSP container. GenerateRsaKey creates the 2048-bit
 * key and writes its public half as XML to key/cert.xml under BASE_PATH. ExportPublicKeyBase64
 * reads that file back. GetSignature and DoesPublicKeyExists open the existing container through
 * the shared CSP_PARAMS, so GenerateRsaKey must have run first. GetSignature signs UTF-8 text with
 * SHA-256. VerifySignature checks such a signature against any public key given as XML.
 */
using System;
using System.IO;
using System.Security.AccessControl;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Text;

namespace LanteNoDll
{
    public static class RsaClientCertificateManager
    {
        /// <summary>
        /// Provider type passed to the CspParameters built in GenerateRsaKey.
        /// </summary>
        private static readonly int PROV_RSA_FULL = 1;
        private static readonly string CONTAINER_NAME = "LanteNoRsa";
        private static readonly string BASE_PATH = @"C:\Users\Public\LanteNo";
        /// <summary>
        /// UseExistingKey makes every provider built from these parameters open the existing
        /// container. It fails with CryptographicException instead of creating a new key.
        /// </summary>
        private static CspParameters CSP_PARAMS = new CspParameters()
        {
            Flags = CspProviderFlags.UseMachineKeyStore | CspProviderFlags.UseExistingKey,
            KeyContainerName = CONTAINER_NAME,
        };

        /// <summary>
        /// Returns the Base64 of the XML file's bytes, not the XML text itself. Returns null when
        /// the file does not exist.
        /// </summary>
        public static string ExportPublicKeyBase64()
        {
            string publicKeyPath = Path.Combine(BASE_PATH, "key/cert.xml");
            if (File.Exists(publicKeyPath))
            {
                return Convert.ToBase64String(File.ReadAllBytes(publicKeyPath));
            }

            return null;
        }

        public static byte[] GetSignature(string dataToSign = "some data to sign")
        {
            RSACryptoServiceProvider rsa = new RSACryptoServiceProvider(CSP_PARAMS);

            rsa.ExportParameters(true);

            // Hash and sign the data
            byte[] dataToSignArray = Encoding.UTF8.GetBytes(dataToSign);
            // Exports the private parameters, which throws if the container cannot be opened.
            // SignData imports them into a separate provider.
            var key = rsa.ExportParameters(true);
            return SignData(dataToSignArray, key);
        }

        /// <summary>
        /// Returns true when the container opens and the public key file exists or can be written.
        /// Any exception, including a failed file write, gives false.
        /// </summary>
        public static bool DoesPublicKeyExists()
        {
            try
            {
                RSACryptoServiceProvider rsa = new RSACryptoServiceProvider(2048, CSP_PARAMS);
                string keyFilePath = Path.Combine(BASE_PATH, "key/cert.xml");
                if (!File.Exists(keyFilePath))
                {
                    ExportXmlPublicKey(rsa);
                }
            }
            catch (Exception)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// RSACryptoServiceProvider.SignData hashes with SHA-256 and uses PKCS#1 v1.5 padding.
        /// </summary>
        private static byte[] SignData(byte[] dataToSign, RSAParameters key)
        {
            RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
            rsa.ImportParameters(key);

            return rsa.SignData(dataToSign, CryptoConfig.MapNameToOID("SHA256"));
        }

        /// <summary>
        /// strSignedData must be Base64, otherwise FormatException is thrown. The text is encoded
        /// as UTF-8, as in GetSignature, so signatures from there verify here.
        /// </summary>
        public static bool VerifySignature(string strDataToVerify, string strSignedData, string publicKeyXml)
        {
            byte[] dataToVerify = Encoding.UTF8.GetBytes(strDataToVerify);
            byte[] signedData = Convert.FromBase64String(strSignedData);

            RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
            rsa.FromXmlString(publicKeyXml);

            return rsa.VerifyData(dataToVerify, CryptoConfig.MapNameToOID("SHA256"), signedData);
        }

        public static void GenerateRsaKey()
        {
            CspParameters csp = new CspParameters(PROV_RSA_FULL);
            csp.KeyContainerName = CONTAINER_NAME;
            csp.Flags = CspProviderFlags.UseMachineKeyStore;
            csp.ProviderName = "Microsoft Strong Cryptographic Provider";

            // Grants GenericRead on the key container to the well-known World (Everyone) SID.
            CryptoKeyAccessRule rule = new CryptoKeyAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null), CryptoKeyRights.GenericRead, AccessControlType.Allow);
            csp.CryptoKeySecurity = new CryptoKeySecurity();
            csp.CryptoKeySecurity.SetAccessRule(rule);

            RSACryptoServiceProvider rsa = new RSACryptoServiceProvider(2048, csp);

            ExportXmlPublicKey(rsa);
        }

        /// <summary>
        /// Overwrites any existing file. ToXmlString(false) writes only the public modulus and
        /// exponent. The key folder must already exist, since nothing here creates it.
        /// </summary>
        private static void ExportXmlPublicKey(RSACryptoServiceProvider rsa)
        {
            string publicKeyPath = Path.Combine(BASE_PATH, "key/cert.xml");

            if (File.Exists(publicKeyPath))
            {
                File.Delete(publicKeyPath);
            }

            File.WriteAllText(publicKeyPath, rsa.ToXmlString(false));
        }
    }
}
