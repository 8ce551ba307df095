namespace JALRAREN.Common.Encryption
{
    using System;
    using System.Security.Cryptography;
    using System.Text;

    /// <summary>
    /// The add-in's scheme (Common.EncryptString): AES in ECB mode, the key built from the MD5 of
    /// the pass phrase, the text taken as ASCII, the result in Base64.
    /// </summary>
    public static class OldAES
    {
        public static string Encrypt(string text, string key)
        {
            using (var aes = new RijndaelManaged())
            using (var md5 = new MD5CryptoServiceProvider())
            {
                var keyBytes = new byte[32];
                var hash = md5.ComputeHash(Encoding.ASCII.GetBytes(key));
                Array.Copy(hash, 0, keyBytes, 0, 16);
                Array.Copy(hash, 0, keyBytes, 15, 16);

                aes.Key = keyBytes;
                aes.Mode = CipherMode.ECB;

                var values = Encoding.ASCII.GetBytes(text);
                using (var encryptor = aes.CreateEncryptor())
                {
                    return Convert.ToBase64String(encryptor.TransformFinalBlock(values, 0, values.Length));
                }
            }
        }
    }
}
