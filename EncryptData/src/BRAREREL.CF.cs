// The licence file's encryption and text encoding that cReg calls (written from cReg's calls):
// a1 encrypts (a) and decrypts (b) with TripleDES under a key derived by PBKDF1 over MD5,
// a2 turns a secret's bytes into key material, b2 writes bytes as text and b1 reads them back.
using System;
using System.IO;
using System.Security.Cryptography;

namespace BRAREREL.CF
{
    internal static class a1
    {
        public enum c { Tdes }
        public enum d { pbkdf1 }
        public enum t { md5 }

        /// <summary>Encrypts data; salt and secret give the key and the IV.</summary>
        public static byte[] a(byte[] data, byte[] salt, byte[] secret, c cipher, d derive, t hash)
        {
            return Run(data, salt, secret, hash, true);
        }

        /// <summary>Decrypts what a made from the same salt and secret.</summary>
        public static byte[] b(byte[] data, byte[] salt, byte[] secret, c cipher, d derive, t hash)
        {
            return Run(data, salt, secret, hash, false);
        }

        private static byte[] Run(byte[] data, byte[] salt, byte[] secret, t hash, bool encrypt)
        {
            PasswordDeriveBytes kdf = new PasswordDeriveBytes(secret, salt, hash.ToString().ToUpperInvariant(), 100);
            using (TripleDES tdes = TripleDES.Create())
            {
                tdes.Key = kdf.GetBytes(24);
                tdes.IV = kdf.GetBytes(8);
                ICryptoTransform transform = encrypt ? tdes.CreateEncryptor() : tdes.CreateDecryptor();
                using (MemoryStream ms = new MemoryStream())
                {
                    using (CryptoStream cs = new CryptoStream(ms, transform, CryptoStreamMode.Write))
                        cs.Write(data, 0, data.Length);
                    return ms.ToArray();
                }
            }
        }
    }

    internal static class a2
    {
        /// <summary>Key material from a secret's bytes: their MD5 hash.</summary>
        public static byte[] a(byte[] bytes)
        {
            using (MD5 md5 = MD5.Create())
                return md5.ComputeHash(bytes);
        }
    }

    /// <summary>Reads back the text that b2 wrote (Base64) as bytes.</summary>
    internal sealed class b1
    {
        private readonly char[] m_Chars;
        public b1(char[] chars) { m_Chars = chars; }
        public byte[] g() { return Convert.FromBase64CharArray(m_Chars, 0, m_Chars.Length); }
    }

    /// <summary>Writes bytes as ASCII text (Base64), for the licence file.</summary>
    internal sealed class b2
    {
        private readonly byte[] m_Bytes;
        public b2(byte[] bytes) { m_Bytes = bytes; }
        public char[] g() { return Convert.ToBase64String(m_Bytes).ToCharArray(); }
    }
}
