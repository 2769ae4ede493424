/*
 * Holds a signature string and a data string as a serializable pair. Both are set by the
 * constructor and can be changed afterwards.
 */
using System;
using System.Security.Cryptography;
using System.Security.Permissions;

namespace LanteNoDll.Models
{
    [Serializable]
    public class ResponseHttpFichiersRetourSync
    {
        public ResponseHttpFichiersRetourSync(string sign, string data)
        {
            SignatureSeo = sign;
            Data = data;
        }

        public string SignatureSeo { get; set; }
        public string Data { get; set; }
    }
}
