// Stand-in for RenleTro.Utility.Security (the maker's crypto helpers), which no registry serves.
using System;
using System.Security.Cryptography;
using System.Text;

namespace RenleTro.Utility
{
    public static class Security
    {
        /// <summary>HMAC-SHA256 of the UTF-8 text under the UTF-8 key, as Base64.</summary>
        public static string EncryptStringHMACSHA256AsBase64(string value, string key)
        {
            using (var hmac = new HMACSHA256(Encoding.UTF8.GetBytes(key)))
                return Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(value ?? "")));
        }
    }
}
