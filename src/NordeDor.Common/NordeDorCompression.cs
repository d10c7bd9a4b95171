/*
 * Packs files into gzip copies, and into a gzip-then-AES ".lyz" form, inside a scratch folder, and
 * unpacks them again. The scratch folder is chosen once in the constructor and held in
 * m_tmpDirectory, and every output path is built by appending a file name to it.
 * CompressEncryptFile writes a ".tmp" gzip file, encrypts that into the ".lyz" file, then deletes
 * the intermediate. DecompressEncryptFile runs the same two stages in reverse and produces a
 * ".log" file. Failures are passed to Log.WriteException, and the method returns an empty string
 * instead of a path.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography;

namespace NordeDor.Common
{
	/// <summary>
	/// Summary description for Compress.
	/// </summary>
	public class NordeDorCompression
	{
		/// <summary>
		/// Scratch folder for every output file. Paths are built by plain concatenation, so the
		/// value must end with a separator. An empty value makes the Compress and Decompress
		/// overloads return nothing.
		/// </summary>
		private string m_tmpDirectory = string.Empty;
		private static string m_IV = "1ZVSVViHHCD60Ibvsdltqg=="; // this build's own key pair (AES-256) for .lyz files
		/// <summary>
		/// Both the encrypt and decrypt paths decode this key and m_IV from Base64, so a ".lyz"
		/// file only round-trips while the two values stay the same.
		/// </summary>
		private static string m_KEY = "WB4zzfG/J8VADPd/XzBDLKe/ZwgKl/ML9mY7ihJ2VGk=";

		/// <summary>
		/// Picks the shared application-data folder plus a NordeDor tmp subfolder, creating it if
		/// needed. Any exception leaves m_tmpDirectory empty.
		/// </summary>
		public NordeDorCompression()
		{
			string strTemp = string.Empty;
			try
			{
				strTemp = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
				if (strTemp == null)
				{
					strTemp = string.Empty;
				}
				else
				{
					// The trailing backslash is what lets later code append file names directly.
					strTemp += @"\NordeDor\data\tmp\";
					if (!Directory.Exists(strTemp))
					{
						Directory.CreateDirectory(strTemp);
					}
				}
			}
			catch (Exception e)
			{
                e.ToString();
				strTemp = string.Empty;
			}

			m_tmpDirectory = strTemp;
		}

		/// <summary>
		/// Uses the given path exactly as passed, with no existence check and no separator added.
		/// </summary>
		public NordeDorCompression(string path)
		{
			m_tmpDirectory = path; 
		}

		/// <summary>
		/// Returns an empty string when there is no scratch folder, no name, or no such file.
		/// Otherwise it returns the gzip copy's path, which keeps the original file name.
		/// </summary>
		public string Compress(string strFileToCompress)
		{
			string strTemp = string.Empty;
			if (!string.IsNullOrEmpty(m_tmpDirectory) && !string.IsNullOrEmpty(strFileToCompress) && File.Exists(strFileToCompress))
			{
				strTemp = CompressFile(strFileToCompress);
			}

			// if m_tmpDirectcory is empty then this returns an empty string
			// if it is not empty then it returns the compressed file path+name
			return(strTemp);
		}

        /// <summary>
        /// lstFiles must not be null because Count is read. Missing files and files that fail to
        /// compress are skipped, so the result can be shorter than the input.
        /// </summary>
        public List<string> Compress(List<string> lstFiles) {
            List<string> lstReturn = new List<string>();
			if (!string.IsNullOrEmpty(m_tmpDirectory) && lstFiles.Count > 0)
			{ 
				foreach (string strFile in lstFiles)
				{
					if (File.Exists(strFile))
					{
						string strTemp = CompressFile(strFile);
						if (!string.IsNullOrEmpty(strTemp))
						{
							lstReturn.Add(strTemp);
						}
					}
				}
			}
			// if m_tmpDirectcory is empty then this returns an empty list
			// if it is not empty then it returns the compressed file paths+names
			return (lstReturn);
        }

		/// <summary>
		/// Returns the ".lyz" path on success or an empty string on failure. Unlike Compress, it
		/// does not check m_tmpDirectory or whether the file exists before starting.
		/// </summary>
		public string CompressEncryptFile(string strFileToCompress)
		{	
			FileInfo fileCompressed = new FileInfo(strFileToCompress);
			// Only the base name is kept, so for example "a.log" and "a.dat" both map to "a.lyz"
			// and overwrite each other.
			string strEncFileToCompress = m_tmpDirectory + Path.GetFileNameWithoutExtension(fileCompressed.Name) + ".lyz";
			AesCryptoServiceProvider provider = new AesCryptoServiceProvider();
			provider.Key = Convert.FromBase64String(m_KEY);
			provider.IV = Convert.FromBase64String(m_IV);
			ICryptoTransform encryptor = provider.CreateEncryptor();


            string strOrigFilePath = strFileToCompress;
            // The comparison is case-sensitive, so ".DAT" is not decrypted first. For ".dat", the
            // path is replaced by whatever LogEncryption.DecryptLogFile returns.
            if ( fileCompressed.Extension.Equals(".dat") )
            {
                strFileToCompress = LogEncryption.DecryptLogFile(strFileToCompress);
            }
            // Refreshed so the variable describes the file actually being read.
            fileCompressed = new FileInfo(strFileToCompress);
            

			try
			{ 

                // When this using statement closes, the file is closed
				using (FileStream fUncompressed = new FileStream(strFileToCompress, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
				{
					using (BinaryReader binUncompressed = new BinaryReader(fUncompressed))
					{
						// When this using statement closes, the file is closed
						using (FileStream fCompressed = new FileStream(strEncFileToCompress + ".tmp", FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite))
						{
							using (GZipStream compressionStream = new GZipStream(fCompressed, CompressionMode.Compress))
							{			
								using (BinaryWriter  binCompressed = new BinaryWriter(compressionStream))
								{
									// ReadBytes returns fewer than 102400 bytes on the last chunk,
									// which advances Position to Length and ends the loop.
									while(fUncompressed.Position != fUncompressed.Length)
									{
										Byte[] vb = binUncompressed.ReadBytes(1024 * 100);				
										binCompressed.Write(vb);
									}
								}
							}
						}
					}		
                }

                // This starts only after the nested usings above have disposed the GZipStream,
                // which writes the gzip trailer; encrypting earlier would yield a truncated
                // archive.
                using (FileStream fSource = new FileStream(strEncFileToCompress + ".tmp", FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite))
                {
                    using (BinaryReader binSource = new BinaryReader(fSource))
                    {
                        // When this using statement closes, the file is closed
                        using (FileStream fTarget = new FileStream(strEncFileToCompress, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite))
                        {
                            using (CryptoStream stream = new CryptoStream(fTarget, encryptor, CryptoStreamMode.Write))
                            {
                                using (BinaryWriter binTarget = new BinaryWriter(stream))
                                {
                                    while (fSource.Position != fSource.Length)
                                    {
                                        Byte[] vb = binSource.ReadBytes(1024 * 100);
                                        binTarget.Write(vb);
                                    }
                                }
                            }
                        }
                    }
                }
				// A differing path means a decrypted copy was produced and belongs to this method.
				if(!strFileToCompress.Equals(strOrigFilePath)) {
					File.Delete(strFileToCompress); //delete temp file that was created by the decryption process
				}
				File.Delete(strEncFileToCompress+".tmp"); //delete temp compressed file
			}
			catch (Exception ex)
			{
				Log.WriteException(ex);
				ex.ToString();
				// Best-effort cleanup. Errors while deleting are ignored so that the failure is
				// still reported as an empty string.
				try
				{
					if (!strFileToCompress.Equals(strOrigFilePath))
					{
						File.Delete(strFileToCompress);
					}
					File.Delete(strEncFileToCompress + ".tmp");
				}
				catch (Exception)
				{
				}
				return string.Empty;
			}
			finally
			{
				// Runs on both success and failure, after all streams using the encryptor are
				// closed.
				encryptor.Dispose();
				provider.Dispose();
			}

			return strEncFileToCompress;
		}

		/// <summary>
		/// Decrypts a ".lyz" file and then gunzips it. The result is always named
		/// "&lt;base&gt;.log" in the scratch folder, whatever the original extension was. Failures
		/// return an empty string.
		/// </summary>
		public string DecompressEncryptFile(string strFileToDeCompress)
		{
			FileInfo fileCompressed = new FileInfo(strFileToDeCompress);
			string strTargetFileUncompressed = m_tmpDirectory + Path.GetFileNameWithoutExtension(fileCompressed.Name) + ".log";
			AesCryptoServiceProvider provider = new AesCryptoServiceProvider();
			provider.Key = Convert.FromBase64String(m_KEY);
			provider.IV = Convert.FromBase64String(m_IV);
			ICryptoTransform decryptor = provider.CreateDecryptor();
			
			
            //Decrypt the file to the temp folder
			try
			{
				using (FileStream fsCompressed = new FileStream(strFileToDeCompress, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite))
				{
					using (CryptoStream stream = new CryptoStream(fsCompressed, decryptor, CryptoStreamMode.Read))
					{
						using (BinaryReader binTargetCompressed = new BinaryReader(stream))
						{
							using (FileStream ft = new FileStream(strTargetFileUncompressed + ".tmp", FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite))
							{
								using (BinaryWriter binTarget = new BinaryWriter(ft))
								{
									Int32 nCounter = -1;
									// Starting at -1 forces a first read. The loop stops when
									// ReadBytes returns an empty array, and writing that empty
									// array adds nothing.
									while (nCounter != 0)
									{
										Byte[] tempBytes = binTargetCompressed.ReadBytes(1024 * 100);
										nCounter = tempBytes.Length;
										binTarget.Write(tempBytes);
									}
								}
							}
						}
                    }

				}

                // The second stage reads the decrypted gzip data from the ".tmp" file, which was
                // closed by the usings above.
                using (FileStream fs = new FileStream(strTargetFileUncompressed + ".tmp", FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite))
                {
                    using (GZipStream stream = new GZipStream(fs, CompressionMode.Decompress))
                    {
                        using (BinaryReader b = new BinaryReader(stream))
                        {
                            using (FileStream fss = new FileStream(strTargetFileUncompressed, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite))
                            {
                                using (BinaryWriter bb = new BinaryWriter(fss))
                                {
                                    Int32 nCounter = -1;
                                    while (nCounter != 0)
                                    {
                                        Byte[] tempBytes = b.ReadBytes(1024 * 100);
                                        nCounter = tempBytes.Length;
                                        bb.Write(tempBytes);
                                    }
                                }
                            }
                        }
                    }
                }
				// The intermediate file is removed only on success. On failure it stays in the
				// scratch folder.
				File.Delete(strTargetFileUncompressed+".tmp");

            }
			catch (Exception ex )
			{
				Log.WriteException(ex);
                ex.ToString();
				return string.Empty;
			}
			finally
			{
				decryptor.Dispose();
				provider.Dispose();
			}
			return strTargetFileUncompressed;
		}	

		/// <summary>
		/// Writes a gzip copy under the same file name into m_tmpDirectory, reading 100 bytes at a
		/// time. It returns that path, or an empty string after logging an exception.
		/// </summary>
		private string CompressFile(string strFileToCompress)
		{
			FileStream fsUncompressed = null;
			FileStream fsCompressed = null;
			GZipStream gzCompressionStream = null;
			FileInfo fiUncompressed = new FileInfo(strFileToCompress);
			string strTargetFile = m_tmpDirectory + fiUncompressed.Name;

			try
			{
				fsUncompressed = new FileStream(strFileToCompress, FileMode.Open, FileAccess.Read);
				fsCompressed = new FileStream(strTargetFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite);
				gzCompressionStream = new GZipStream(fsCompressed, CompressionMode.Compress);
				long nTotal = 0;
				long nLength = fsUncompressed.Length;
				int nByte = 0;
				// This is the index of the final partial block. For a 250-byte file it is 2: reads
				// at nTotal 0 and 100 write 100 bytes each, and at nTotal 200 the test 200/100==2
				// writes only the 50 bytes read.
				int nWriteFinalLength = (int)(nLength/100);
				while (nTotal < nLength)
				{
					byte[] bytes = new byte[100];	
					nByte = fsUncompressed.Read(bytes,0,100);
					// we may have less than a 100 bytes but not zero bytes so we need to
					// calculate it this way because if we use the length from the input 
					// buffer(bytes) we will get DupData written to the file.
					if (nTotal/100 == nWriteFinalLength)
					{
						gzCompressionStream.Write(bytes,0,nByte);
					}
					else
					{
						gzCompressionStream.Write(bytes,0,100);
					}
					// Advancing by the bytes actually read, not by 100, is what stops the loop
					// exactly at nLength.
					nTotal+=nByte;
				}
			}
            catch (Exception ex )
			{
				Log.WriteException(ex);
                ex.ToString();
				return string.Empty;
			}
			finally
			{				
				// Source first, then the GZipStream so its trailer is flushed before the target
				// FileStream under it is closed.
				if (fsUncompressed != null)
				{
					fsUncompressed.Dispose(); fsUncompressed = null;
				}
				if (gzCompressionStream != null)
				{
					gzCompressionStream.Dispose(); gzCompressionStream = null;
				}				
				if (fsCompressed != null)
				{
					fsCompressed.Dispose(); fsCompressed = null;
				}		
			}
			return strTargetFile;
		}
		// This should not be used.
		private string Decompress(string strFileToDecompress)
		{
			// Returns an empty string unless the scratch folder is set and the file exists.
			string strTemp = string.Empty;
			if (!string.IsNullOrEmpty(m_tmpDirectory) && !string.IsNullOrEmpty(strFileToDecompress) && File.Exists(strFileToDecompress) )
			{
				strTemp = DecompressFile(strFileToDecompress);
			}
			return strTemp;
		}

		/// <summary>
		/// lstFiles must not be null. Missing files and failed decompressions are left out of the
		/// returned list.
		/// </summary>
		public List<string> Decompress(List<string> lstFiles)
		{
			List<string> lstReturn = new List<string>();
			if (!string.IsNullOrEmpty(m_tmpDirectory) && lstFiles.Count > 0)
			{ 
				foreach (string strFile in lstFiles)
				{
					if (File.Exists(strFile))
					{
						string strTemp = DecompressFile(strFile);
						if (strTemp != string.Empty)
						{
							lstReturn.Add(strTemp);
						}
					}
				}
			}
			return lstReturn;
		}

		/// <summary>
		/// Gunzips into a file of the same name in m_tmpDirectory, stopping once the length
		/// recorded in the archive has been written.
		/// </summary>
		private string DecompressFile(string strFileToDecompress)
		{
			FileStream fsUncompressed = null;
			FileStream fsCompressed = null;
			GZipStream gzCompressionStream = null;
			FileInfo fiUncompressed = new FileInfo(strFileToDecompress);
			string strTargetFile = m_tmpDirectory + fiUncompressed.Name;

			try
			{
				fsUncompressed = new FileStream(strFileToDecompress, FileMode.Open, FileAccess.Read);
				fsCompressed = new FileStream(strTargetFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite);
				gzCompressionStream = new GZipStream(fsUncompressed, CompressionMode.Decompress);
				byte[] nbyLength = new byte[4];
				// A gzip file ends with the uncompressed size modulo 2^32 in its last 4 bytes.
				// Position is reset afterwards so the GZipStream starts reading from the header.
				fsUncompressed.Position = fsUncompressed.Length - 4;
				fsUncompressed.Read(nbyLength,0,4);
				fsUncompressed.Position = 0;
				// Read as an Int32 in machine byte order. Inputs of 2 GB or more do not give their
				// true length here.
				int nLastActValue = BitConverter.ToInt32(nbyLength,0);

				int nTotal = 0;
				int nByte = 0;
				int nWriteFinalLength = nLastActValue/100;
				// For example, a recorded size of 250 gives reads of 100, 100 and 50 bytes, ending
				// with nTotal at 250.
				while (nTotal < nLastActValue)
				{
					byte[] bytes = new byte[100];	
					nByte = gzCompressionStream.Read(bytes,0,100);
					if (nByte == 0)
					{
						// An archive shorter than its recorded size ends up in the catch block,
						// which returns an empty string.
						throw new EndOfStreamException();
					}
					// we may have less than a 100 bytes but not zero bytes so we need to
					// calculate it this way because if we use the length from the input 
					// buffer(bytes) we will get DupData written to the file.
					if (nTotal/100 == nWriteFinalLength)
					{
						fsCompressed.Write(bytes,0,nByte);
					}
					else
					{
						fsCompressed.Write(bytes,0,nByte);
					}
					nTotal+=nByte;
				}
			}
            catch (Exception ex )
			{
				Log.WriteException(ex);
                ex.ToString();
				return string.Empty;
			}
			finally
			{				
				// The GZipStream wraps the source here, so it is disposed after the source stream.
				// The output FileStream is closed last.
				if (fsUncompressed != null)
				{
					fsUncompressed.Dispose(); fsUncompressed = null;
				}
				if (gzCompressionStream != null)
				{
					gzCompressionStream.Dispose(); gzCompressionStream = null;
				}				
				if (fsCompressed != null)
				{
					fsCompressed.Dispose(); fsCompressed = null;
				}		
			}
			return strTargetFile;
		}
	}
}
