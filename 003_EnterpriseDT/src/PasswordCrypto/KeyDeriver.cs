/*
 * Derives a 32-byte PBKDF2 key from a password and a text salt, using HMAC-SHA256 with 600000
 * iterations, and returns it as Base64 text.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace PasswordCrypto
{
    internal class KeyDeriver
    {
        private static int Iterations = 600000;
        /// <summary>
        /// 32 bytes equals one HMAC-SHA256 block, the PRF passed below.
        /// </summary>
        private static int KeyLength = 32;

        public static string DeriveKey(string password, string saltText)
        {
            var salt = Encoding.UTF8.GetBytes(saltText);
            var key = new Rfc2898DeriveBytes(password, salt, Iterations, HashAlgorithmName.SHA256)
                .GetBytes(KeyLength);

            // 32 bytes encode to 44 Base64 characters.
            return Convert.ToBase64String(key);
        }
    }
}
