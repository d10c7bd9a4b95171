/*
 * Provides fixed-prefix MD5, plain MD5 and SHA-256 string hashes, plus AES encryption and
 * decryption of UTF-8 text to and from Base64. The text methods all share one static provider,
 * which only creates a new transform per call under a lock. Encrypting and then decrypting
 * round-trips only when both calls get the same key and IV bytes, and the two byte-array overloads
 * take them in opposite order.
 */
using System;
using System.Security.Cryptography;
using System.IO;
using System.Text;

namespace NordeDor.Common
{
	/// <summary>
	/// Summary description for Crypto.
	/// </summary>
	
	public class NordeDorCrypto
	{
		public const string PASSWORD_PROMPT_PWD = "REPLACE_WITH_PASSWORD_PROMPT_PWD";
		// This is the initialization vector which is needed for decryption
		// set to a static string to eliminate one more piece of I/O and for netork comm's
        public const string DefaultIV = "0JR+jc7eSiurh408lYi9xA=="; // this build's own key pair (AES-256), shared with the server through this class

        public const string DefaultKey = "g6g0CKl+SItzWek94JOuTZMGo8QsXdZ8XC1OTMYpH/E=";

        /// <summary>
        /// Shared by every thread; it is touched only inside lock(provider).
        /// </summary>
        private static AesCryptoServiceProvider provider;
		private static ICryptoTransform encryptor = null;
		private static ICryptoTransform decryptor = null;

        static NordeDorCrypto()
        {
            provider = new AesCryptoServiceProvider();
        }

        public NordeDorCrypto()
        {
        }

        public static string GetHased(string data)
        {
           // The fixed prefix makes these hashes differ from GetHashNoSeed for the same input.
           // ASCII encoding turns each non-ASCII character into '?' before hashing.
           byte[] bytes = new MD5CryptoServiceProvider().ComputeHash(Encoding.ASCII.GetBytes("135790" + data));
            return Convert.ToBase64String(bytes);
        }

        // this is used when transferring data from one NordeDor database to another
        public static string GetHashNoSeed(string data)
        {
            byte[] bytes = new MD5CryptoServiceProvider().ComputeHash(Encoding.ASCII.GetBytes(data));
            return Convert.ToBase64String(bytes);
        }

        public static string GetSHA2(string data)
        {
            SHA256Managed sha256 = new SHA256Managed();
            // BitConverter yields pairs such as "3F-A0-..."; removing the dashes leaves 64
            // uppercase hex characters for the 32-byte digest.
            string strResult = BitConverter.ToString(sha256.ComputeHash(Encoding.ASCII.GetBytes(data)));
            strResult = strResult.Replace("-", "");
            return strResult;

        }

		public static int EncryptText( string plainText, out string crypText)
		{
			byte[] arInitVector = (Convert.FromBase64String(DefaultIV));
			byte[] arKey = (Convert.FromBase64String(DefaultKey));

			int result = 0;

			try
			{
				// The overload below returns 0 or throws, so in practice only the catch changes
				// the result.
				result = EncryptText(arInitVector, arKey, plainText, out crypText);
				if (result != 0)
				{
					return result;
				}
			}
            catch (Exception e)
            {
                // Any failure, such as bad Base64 in the constants, is turned into this error code
                // and logged rather than thrown.
                result = 900008002;
                Log.WriteFormatted("Error: " + result.ToString(), e.Message);
                crypText = null;
            }

			return result;
		}

        /// <summary>
        /// The IV comes before the key here, but DecryptText takes the key first.
        /// </summary>
        public static int EncryptText(byte[] arIv, byte[] arKey, string plainText, out string crypText)
        {
            int res = 0;
            crypText = null;
            try
            {
                ICryptoTransform encryptor;
                lock (provider)
                {
                    // Each call gets its own transform, so only its creation is serialized and the
                    // stream work below runs without the lock.
                    encryptor = provider.CreateEncryptor(arKey, arIv);
                }

                using (encryptor)
                using (MemoryStream mem = new MemoryStream())
                using (CryptoStream memry = new CryptoStream(mem, encryptor, CryptoStreamMode.Write))
                {
                    byte[] arTempPlain = Encoding.UTF8.GetBytes(plainText);
                    memry.Write(arTempPlain, 0, arTempPlain.Length);
                    // This flushes the padded last block. With the provider's default padding, 5
                    // plaintext bytes become 16 cipher bytes, which is 24 Base64 characters.
                    memry.FlushFinalBlock();
                    // The writes leave the position at the end, so it is rewound before reading
                    // back.
                    mem.Position = 0;
                    byte[] crypted = new byte[mem.Length];
                    mem.Read(crypted, 0, (int)mem.Length);
                    memry.Close();
                    mem.Close();
                    crypText = Convert.ToBase64String(crypted);
                }


                return res;
            }
            catch
            {
                // Exceptions reach the caller unchanged, for example on a wrong key or IV length.
                throw;
            }
        }
        public static int DecryptText(byte[] arKey, byte[] arIv, string crypText, out string plainText)
        {
            int res = 0;
            plainText = null;


            try
            {
                ICryptoTransform decryptor;
                lock (provider)
                {
                    decryptor = provider.CreateDecryptor(arKey, arIv);
                }

                // Input that is not valid Base64 throws here, before any decryption.
                byte[] crypted = Convert.FromBase64String(crypText);
                using (decryptor)
                using (MemoryStream mem = new MemoryStream())
                using (CryptoStream memry = new CryptoStream(mem, decryptor, CryptoStreamMode.Write))
                {
                    memry.Write(crypted, 0, crypted.Length);
                    // A wrong key or damaged input usually fails here, when the padding is checked
                    // and removed.
                    memry.FlushFinalBlock();
                    mem.Position = 0;
                    byte[] plain = new byte[mem.Length];
                    mem.Read(plain, 0, (int)mem.Length);
                    memry.Close();
                    mem.Close();
                    plainText = Encoding.UTF8.GetString(plain);
                }

                return res;
            }
            catch
            {
                throw;
            }
        }
	}
}
