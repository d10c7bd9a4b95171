using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace NordeDor.Common
{
    /// <summary>
    /// Encryption of the .dat log files. Each record is protected for this machine (data
    /// protection, machine scope) and written as a 4-byte length followed by the protected bytes,
    /// so records can sit back to back in the file and be read back one by one.
    /// </summary>
    public static class LogEncryption
    {
        public static byte[] Encrypt(StringBuilder strInfo)
        {
            byte[] protectedBytes = ProtectedData.Protect(Encoding.UTF8.GetBytes(strInfo.ToString()), null, DataProtectionScope.LocalMachine);
            byte[] record = new byte[4 + protectedBytes.Length];
            BitConverter.GetBytes(protectedBytes.Length).CopyTo(record, 0);
            protectedBytes.CopyTo(record, 4);
            return record;
        }

        /// <summary>
        /// Writes the plain text of an encrypted log to a temporary file of its own (the log's name,
        /// .log) and returns that file's name; the caller deletes it. A record cut short at the end of
        /// the file (one still being written) ends the text.
        /// </summary>
        public static string DecryptLogFile(string strFile)
        {
            string strTarget = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + "-" + Path.GetFileNameWithoutExtension(strFile) + ".log");
            using (FileStream fs = new FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (BinaryReader reader = new BinaryReader(fs))
            using (StreamWriter writer = new StreamWriter(strTarget, false, Encoding.UTF8))
            {
                while (fs.Length - fs.Position >= 4)
                {
                    int length = reader.ReadInt32();
                    if (length < 0 || length > fs.Length - fs.Position)
                        break;
                    byte[] plain = ProtectedData.Unprotect(reader.ReadBytes(length), null, DataProtectionScope.LocalMachine);
                    writer.Write(Encoding.UTF8.GetString(plain));
                }
            }
            return strTarget;
        }
    }
}
