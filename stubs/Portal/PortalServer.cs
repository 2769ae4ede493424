// STAND-IN for the remote web portal that LanteNo and LanteNoService talk to (the real portal cannot be had).
// Not part of the product: an HttpListener on 127.0.0.1:<port> that speaks the client's protocol
// (LanteNoService/SuiteEntrepriseManager.cs, LanteNo/WindowPairingSuiteEntreprise.cs) with
// LanteNoDll's own members. Its private key is portal.pfx (beside this file); its certificate is the client's
// LanteNoDll/Security/PublicKeyLanteNoSeo.cer. Everything it keeps lies under the data folder it is given:
//   clients/<hash>.xml    public keys of the paired clients
//   outbox/<TYPE>/<file>  files waiting for GetFichiers; TYPE is the folder's name (REL, SDD_IMP, LCR_IMP...)
//   delivered/<TYPE>/     files already answered once (so a second GetFichiers gets nothing new)
//   inbox/, factures/     files received by UploadFichiers and UploadFactureFournisseur
// Requests (the last segment of the URL's path names the request):
//   POST .../Pairing                  body: the JSON that LanteNo's pairing_secom writes; registers the client's key
//   POST .../GetFichiers              answers the outbox files of the requested types, signed
//   POST .../UploadFichiers           HTTP 202 "DONE:n|FAILED:m|FILES_FAILED:<base64 of names joined by ';'>"
//   POST .../UploadFactureFournisseur the same, then "|FILES_ERR:<JSON name -> reason>"
// Refusal rule: an empty file (0 bytes) is refused and named in FILES_FAILED; every other file is stored.
// A request signed by an unknown key gets "ERROR:PUBLICKEY_UNKNOWN", a bad signature "ERROR:SIGNATURE_INVALID".
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using LanteNoDll;
using LanteNoDll.Models;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Portal
{
    public class PortalServer
    {
        // The client signs this text with its own key on every sync request.
        private const string SignedBySync = "some data to sign";
        private readonly HttpListener listener = new HttpListener();
        private readonly RSACryptoServiceProvider rsa;
        public string DataDir { get; }

        public PortalServer(int port, string dataDir)
        {
            DataDir = Path.GetFullPath(dataDir);
            var pfx = new X509Certificate2(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "portal.pfx"), "", X509KeyStorageFlags.Exportable);
            rsa = (RSACryptoServiceProvider)pfx.PrivateKey;
            foreach (var dir in new[] { "clients", "outbox", "delivered", "inbox", "factures" })
                Directory.CreateDirectory(Path.Combine(DataDir, dir));
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        }

        public PortalServer Start()
        {
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
            return this;
        }

        public void Stop() => listener.Close();

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); }
                catch (Exception) { return; }
                int status = 200;
                string answer;
                string request = ctx.Request.Url.AbsolutePath.TrimEnd('/').Split('/').Last();
                try
                {
                    string body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                    switch (request.ToUpperInvariant())
                    {
                        case "PAIRING": answer = Pairing(JObject.Parse(body)); break;
                        case "GETFICHIERS": answer = GetFichiers(ParseForm(body)); break;
                        case "UPLOADFICHIERS": answer = Upload(ParseForm(body), "inbox", false, ref status); break;
                        case "UPLOADFACTUREFOURNISSEUR": answer = Upload(ParseForm(body), "factures", true, ref status); break;
                        default: status = 404; answer = "ERROR:UNKNOWN_REQUEST"; break;
                    }
                }
                catch (Exception ex)
                {
                    answer = "ERROR:" + ex.GetType().Name + " " + ex.Message;
                }
                Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + request + " -> " + status + " " + (answer.Length > 120 ? answer.Substring(0, 120) + "..." : answer));
                byte[] bytes = Encoding.UTF8.GetBytes(answer);
                ctx.Response.StatusCode = status;
                ctx.Response.ContentLength64 = bytes.Length;
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        // The client joins "name=value" pairs with '&' without URL-encoding, '+' written as ' '.
        private static Dictionary<string, string> ParseForm(string body)
        {
            var form = new Dictionary<string, string>();
            foreach (string pair in body.Split('&'))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0)
                    form[pair.Substring(0, eq)] = pair.Substring(eq + 1).Replace(" ", "+");
            }
            return form;
        }

        private static string Plus(JObject json, string name) => ((string)json[name] ?? "").Replace(" ", "+");

        private string ClientFile(string publicKeyXml) =>
            Path.Combine(DataDir, "clients", RsaSuiteEntrepriseCertificateManager.GetHash256(publicKeyXml).Replace('/', '_') + ".xml");

        private string Pairing(JObject json)
        {
            byte[] key = rsa.Decrypt(Convert.FromBase64String(Plus(json, "key")), true);
            string osVersion = AesManager.DecryptStringFromBytes_AesManaged(Plus(json, "osversion"), key);
            string user = AesManager.DecryptStringFromBytes_AesManaged(Plus(json, "username"), key);
            string machine = AesManager.DecryptStringFromBytes_AesManaged(Plus(json, "machinename"), key);
            string publicKeyXml = Encoding.UTF8.GetString(Convert.FromBase64String(
                AesManager.DecryptStringFromBytes_AesManaged(Plus(json, "publickey"), key)));
            if (!RsaClientCertificateManager.VerifySignature(osVersion, Plus(json, "signature"), publicKeyXml))
                return "ERROR:SIGNATURE_INVALID";
            File.WriteAllText(ClientFile(publicKeyXml), publicKeyXml);
            return "OK:" + user + "@" + machine;
        }

        // Decrypts the AES key and checks that the request comes from a paired client; null when it does.
        private string CheckClient(Dictionary<string, string> form, out byte[] key)
        {
            key = rsa.Decrypt(Convert.FromBase64String(form["key"]), true);
            string publicKeyXml = Encoding.UTF8.GetString(Convert.FromBase64String(
                AesManager.DecryptStringFromBytes_AesManaged(form["publickey"], key)));
            if (!File.Exists(ClientFile(publicKeyXml)))
                return "ERROR:PUBLICKEY_UNKNOWN";
            if (!RsaClientCertificateManager.VerifySignature(SignedBySync, form["signature"], File.ReadAllText(ClientFile(publicKeyXml))))
                return "ERROR:SIGNATURE_INVALID";
            return null;
        }

        private string GetFichiers(Dictionary<string, string> form)
        {
            string error = CheckClient(form, out byte[] key);
            if (error != null)
                return error;
            var types = AesManager.DecryptStringFromBytes_AesManaged(form["types"], key).Split(';')
                .Select(InfoFolderRetour.GetFichierShortFromTypeFichier).ToList();
            var files = new List<FichierRetourSync>();
            foreach (string typeDir in Directory.GetDirectories(Path.Combine(DataDir, "outbox")))
            {
                string type = Path.GetFileName(typeDir);
                if (!types.Contains("TOUS") && !types.Contains(type))
                    continue;
                foreach (string file in Directory.GetFiles(typeDir))
                {
                    files.Add(new FichierRetourSync
                    {
                        Nom = Path.GetFileName(file),
                        Type = type,
                        CodeBanque = "",
                        Contenu = Convert.ToBase64String(ZipManager.Compress(new MemoryStream(File.ReadAllBytes(file)))),
                        DateCreation = File.GetLastWriteTime(file)
                    });
                    string sent = Directory.CreateDirectory(Path.Combine(DataDir, "delivered", type)).FullName;
                    File.Copy(file, Path.Combine(sent, Path.GetFileName(file)), true);
                    File.Delete(file);
                }
            }
            string data = Convert.ToBase64String(AesManager.EncryptStringToBytes_AesManaged(ZipManager.SerializeToString(files), key));
            // What RsaSuiteEntrepriseCertificateManager.Verify checks: the signature of the SHA-256 of the data.
            byte[] hash = Convert.FromBase64String(RsaSuiteEntrepriseCertificateManager.GetHash256(Convert.FromBase64String(data)));
            string signature = Convert.ToBase64String(rsa.SignData(hash, CryptoConfig.MapNameToOID("SHA256")));
            return ZipManager.SerializeToString(new ResponseHttpFichiersRetourSync(signature, data));
        }

        private string Upload(Dictionary<string, string> form, string folder, bool isFacture, ref int status)
        {
            string error = CheckClient(form, out byte[] key);
            if (error != null)
                return error;
            string user = AesManager.DecryptStringFromBytes_AesManaged(form["userwin"], key);
            byte[] zip = Convert.FromBase64String(AesManager.DecryptStringFromBytes_AesManaged(form["zipfile"], key));
            string dest = Directory.CreateDirectory(Path.Combine(DataDir, folder, DateTime.Now.ToString("yyyyMMdd-HHmmss-fff"))).FullName;
            File.WriteAllText(Path.Combine(dest, "userwin.txt"), user);
            var failed = new List<string>();
            int done = 0;
            using (var archive = new ZipArchive(new MemoryStream(zip), ZipArchiveMode.Read))
            {
                foreach (ZipArchiveEntry entry in archive.Entries)
                {
                    if (entry.Length == 0)
                    {
                        failed.Add(entry.Name);
                        continue;
                    }
                    entry.ExtractToFile(Path.Combine(dest, entry.Name), true);
                    done++;
                }
            }
            status = 202;
            string answer = "DONE:" + done + "|FAILED:" + failed.Count
                            + "|FILES_FAILED:" + Convert.ToBase64String(Encoding.UTF8.GetBytes(string.Join(";", failed)));
            if (isFacture)
                answer += "|FILES_ERR:" + JsonConvert.SerializeObject(failed.ToDictionary(name => name, name => "Fichier vide"));
            return answer;
        }
    }
}
