using System;
using System.Security.Cryptography;
using System.Text;

namespace PasswordCrypto
{
    internal class KeyDeriver
    {
        private static int Iterations = 1000;
        /// <summary>
        /// 20 bytes equals one HMAC-SHA1 block, the class's default PRF.
        /// </summary>
        private static int KeyLength = 20;

        public static string DeriveKey(string password, string saltText)
        {
            // Rfc2898DeriveBytes throws if the salt encodes to fewer than 8 bytes.
            var salt = Encoding.UTF8.GetBytes(saltText);
            var key = new Rfc2898DeriveBytes(password, salt, Iterations)
                .GetBytes(KeyLength);

            return Convert.ToBase64String(key);
        }
    }
}
