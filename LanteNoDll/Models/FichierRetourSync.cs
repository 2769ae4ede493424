/*
 * Holds one file record as plain data: name, type, bank code, text content and creation date.
 * [Serializable] lets BinaryFormatter process it.
 */
using System;
using System.Security.Cryptography;
using System.Security.Permissions;

namespace LanteNoDll.Models
{
    [Serializable]
    public class FichierRetourSync
    {
        public string Nom { get; set; }
        public string Type { get; set; }
        public string CodeBanque { get; set; }
        public string Contenu { get; set; }
        public DateTime DateCreation { get; set; }
    }
}
