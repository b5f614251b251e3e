using System;
using System.Security.Cryptography;
using System.Text;

namespace SlingshotLib
{
    /// <summary>
    /// Encrypts a password with AES under the key and IV below and gives it as Base64 text for a
    /// settings file. The cipher bytes of the last encryption are kept for DecryptWithByteArray.
    /// </summary>
    public class PasswordEncoder
    {
        private static readonly byte[] key = { 0x3A, 0x91, 0x5C, 0x07, 0xE4, 0x2B, 0x68, 0xD1, 0x0F, 0x77, 0xA6, 0x4E, 0xC3, 0x18, 0x95, 0x2D,
                                               0x81, 0x6B, 0xF0, 0x3E, 0x59, 0xB2, 0x14, 0xC7, 0x9D, 0x46, 0xE8, 0x23, 0x7A, 0x05, 0xBF, 0x62 };
        private static readonly byte[] iv = { 0x5E, 0x12, 0xA9, 0x74, 0x0C, 0xD8, 0x33, 0x9B, 0x61, 0xF5, 0x2A, 0x87, 0x4C, 0xE0, 0x16, 0xB3 };

        private byte[] encryptedBytes;

        public string EncryptWithByteArray(string text)
        {
            using (Aes aes = Aes.Create())
            using (ICryptoTransform encryptor = aes.CreateEncryptor(key, iv))
            {
                byte[] plain = Encoding.UTF8.GetBytes(text);
                encryptedBytes = encryptor.TransformFinalBlock(plain, 0, plain.Length);
            }
            return Convert.ToBase64String(encryptedBytes);
        }

        public string DecryptWithByteArray()
        {
            using (Aes aes = Aes.Create())
            using (ICryptoTransform decryptor = aes.CreateDecryptor(key, iv))
            {
                byte[] plain = decryptor.TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length);
                return Encoding.UTF8.GetString(plain);
            }
        }
    }
}
