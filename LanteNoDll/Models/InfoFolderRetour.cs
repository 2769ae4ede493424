/*
 * Pairs a folder path with a file type label. It maps that label, given either as a code or as a
 * French description, to a short code.
 */
using System;
using System.IO;

namespace LanteNoDll.Models
{
    /// <summary>
    /// Class representing a Return Folder Object
    /// </summary>
    public class InfoFolderRetour
    {
        public InfoFolderRetour(string path, string typeFichier)
        {
            TypeFichier = typeFichier;
            FolderPath = path;
            // Computed once here. Setting FolderPath later does not update it. A path ending in a
            // separator gives an empty name.
            FolderName = System.IO.Path.GetFileName(path);
        }

        public string TypeFichier { get; set; }

        /// <summary>
        /// Recomputed from TypeFichier on every read.
        /// </summary>
        public string TypeFichierShort
        {
            get { return GetFichierShortFromTypeFichier(TypeFichier); }
        }

        /// <summary>
        /// Matching is exact and case-sensitive. Any other label starting with "Extraits (relev"
        /// still maps to "REL", and anything else maps to "INCONNU". A null label falls to the
        /// default branch, where StartsWith throws NullReferenceException.
        /// </summary>
        public static string GetFichierShortFromTypeFichier(string typeFichier)
        {
            switch (typeFichier)
            {
                case "TOUS":
                case "Tous les fichiers":
                    return "TOUS";

                case "REL":
                case "Extraits (relevés) de compte":
                    return "REL";

                case "SDD_IMP":
                case "Impayés de prélèvement":
                    return "SDD_IMP";

                case "LCR_IMP":
                case "Impayés de LCR":
                    return "LCR_IMP";

                default:
                    if (typeFichier.StartsWith("Extraits (relev"))
                    {
                        return "REL";
                    }

                    return "INCONNU";
            }
        }

        public string FolderPath { get; set; }
        public string FolderName { get; set; }
    }
}
