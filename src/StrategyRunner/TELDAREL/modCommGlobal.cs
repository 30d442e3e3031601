using System.Security.Cryptography;
using System.Text;

namespace TELDAREL
{
    public static class modCommGlobal
    {
        private static readonly byte[] TRIPLEDES_KEY = { 0x1c, 0x85, 0xcf, 0x10, 0x7c, 0x40, 0x13, 0xb7, 0x7f, 0x2e, 0xde, 0x90, 0x67, 0xdb, 0x00, 0x14, 0x1b, 0x10, 0xe6, 0x47, 0x2f, 0x28, 0xc2, 0x01 };
        private static readonly byte[] TRIPLEDES_IV = { 0x4b, 0x0a, 0xba, 0x0d, 0x77, 0x34, 0x8b, 0x23 };

        /// <summary>
        /// The text's UTF-8 bytes encrypted with triple DES under the library's key. The same text
        /// always gives the same bytes, so a server that knows the clear text can check them.
        /// </summary>
        public static byte[] EncryptTripleDES(string text)
        {
            using (TripleDES tripleDES = TripleDES.Create())
            using (ICryptoTransform encryptor = tripleDES.CreateEncryptor(TRIPLEDES_KEY, TRIPLEDES_IV))
            {
                byte[] clear = Encoding.UTF8.GetBytes(text ?? string.Empty);
                return encryptor.TransformFinalBlock(clear, 0, clear.Length);
            }
        }
    }
}
