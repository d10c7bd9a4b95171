using System;
using System.Runtime.InteropServices;
using System.IO;
using Microsoft.Win32;

namespace NordeDor.ElviLio.Controls
{
	/// <summary>
	/// This is just a class that holds lots of misc. functions that can be used anywhere.
	/// </summary>
	public class Functions
	{
		/// <summary>
		/// Used to get the size of a drive in bytes
		/// </summary>
		/// <param name="sDrive">Drive (C:)</param>
		/// <param name="lpFreeBytesAvailableToCaller">How much is free in bytes</param>
		/// <param name="lpTotalNumberOfBytes">Total bytes on this drive</param>
		/// <param name="lpTotalNumberOfFreeBytes">Total number of free bytes</param>
		/// <returns>Returns 0|1, useful only to determine error</returns>
		[CLSCompliant(false)]
		[DllImport("kernel32.dll", SetLastError=true, CharSet=CharSet.Auto)]
		public static extern int GetDiskFreeSpaceEx(string sDrive, ref ulong lpFreeBytesAvailableToCaller, ref ulong lpTotalNumberOfBytes, ref ulong lpTotalNumberOfFreeBytes);

		private Functions()
		{}

		/// <summary>
		/// This function formats ReadOnly, Hidden, System, Archive and Directory into their 1st
		/// letter abbreviations.
		/// </summary>
		/// <param name="strAttributesIn">String of attributes separated with space eg: Readonly, Hidden, System and Archive</param>
		/// <returns>Returns R, H, S, A and D for Read, Hidden, System, Archive and Directory</returns>
		public static string FormatAttributes(string strAttributesIn)
		{
			string strFormatedAttr="";
			//
			// Check for Read-Only
			//
			if (strAttributesIn.IndexOf("ReadOnly") >= 0)
				strFormatedAttr = "R";
			//
			// Check for Hidden
			//
			if (strAttributesIn.IndexOf("Hidden") >= 0)
				strFormatedAttr += "H";
			//
			// Check for System 
			//
			if (strAttributesIn.IndexOf("System") >= 0)
				strFormatedAttr += "S";

			//
			// Check for Archive 
			//
			if (strAttributesIn.IndexOf("Archive") >= 0)
				strFormatedAttr += "A";
			//
			// Check for Directory 
			//
			if (strAttributesIn.IndexOf("Directory") >= 0)
				strFormatedAttr += "D";

			return strFormatedAttr;
		}

		/// <summary>
		/// This enum is used by FormatSize to specify how to format the size in bytes
		/// </summary>
		public enum Sizes
		{
			/// <summary>
			/// bytes, KB, MB or GB depending on how big it actually is
			/// </summary>
			lowest=0,
			/// <summary>
			/// Display as bytes
			/// </summary>
			bytes=1, 
			/// <summary>
			/// Display as KB
			/// </summary>
			kb, 
			/// <summary>
			/// Display as MB
			/// </summary>
			MB, 
			/// <summary>
			/// Display as GB
			/// </summary>
			GB
		}

		/// <summary>
		/// This function returns a fancy looking size string.
		/// </summary>
		/// <param name="dblSizeInBytes">Size of file</param>
		/// <param name="SizeRequired">The format you wish the output to be</param>
		/// <returns>Returns a formatted number followed by its unit, eg: 619160 MB</returns>
		public static string FormatSize(double dblSizeInBytes, Sizes SizeRequired)
		{
			// dblSizeTemp keeps the original byte count, because the auto-scaling loop overwrites
			// dblSizeInBytes before the minimum-of-one check needs it.
			double dblSize = 0,dblSizeTemp=dblSizeInBytes;
			int iCount = 0;
			// The switch works on the enum's integer value. A value outside the enum matches no
			// case, leaving dblSize at 0 and the text empty, so the result is "0".
			int iIESize = (int)SizeRequired;
			// The fixed sizes and plain bytes use whole numbers. Only the auto-scaled KB, MB and
			// GB cases switch to 3, 2 and 1 decimals.
			string strOutput = "##0";
			string strSizeText = "";
			//
			// check to see if we are suppost to automatically figure out the size, if so, then
			// we need to check if the number is high enough to use bytes, KB, MB
			//
			if ((int)SizeRequired == 0)
			{
				// Dividing only while the value is strictly above 1024 means exactly 1024 bytes
				// stays "1024 bytes" and 1536 becomes 1.5 KB. Each pass bumps iCount, which picks
				// the unit below.
				while (dblSizeInBytes > 1024)
				{
					dblSizeInBytes /= 1024;
					iCount++;
				}
			}
			//
			//select the data size we need and display it
			//
			switch (iIESize)
			{
				case (int)Sizes.lowest:
					switch(iCount)
					{
						case 0:
							dblSize = dblSizeInBytes;
							strSizeText = " bytes";
							break;
						case 1:
							dblSize = dblSizeInBytes;
							strSizeText = " KB";
							strOutput = "F3";
							break;
						case 2:
							dblSize = dblSizeInBytes;
							strSizeText = " MB";
							strOutput = "F2";
							break;
						case 3:
							dblSize = dblSizeInBytes;
							strSizeText = " GB";
							strOutput = "F1";
							break;
						// Four or more divisions, one TB and up, fall here and are shown in TB.
						default:
							dblSize = dblSizeTemp / Math.Pow(1024, 4);
							strSizeText = " TB";
							strOutput = "F1";
							break;
					}
					break;
				case (int)Sizes.bytes:
					dblSize=dblSizeInBytes;
					strSizeText=" bytes";
					break;
				case (int)Sizes.kb:
					dblSize=dblSizeInBytes/1024;
					strSizeText=" KB";
					break;
				case (int)Sizes.MB:
					dblSize=dblSizeInBytes/1024/1024;
					strSizeText=" MB";
					break;
				case (int)Sizes.GB:
					dblSize=dblSizeInBytes/1024/1024/1024;
					strSizeText=" GB";
					break;
			}
			// Any positive size that would show as zero is raised to 1, so 300 bytes requested as
			// KB shows "1 KB". A size of exactly zero still shows as 0.
			if ((dblSize < 1) && (dblSizeTemp > 0))
				dblSize = 1;
			return dblSize.ToString(strOutput) + strSizeText;
		}

		/// <summary>
		/// Used to get the size of a drive in bytes
		/// </summary>
		/// <param name="strPath">Any path type, eg: c:</param>
		/// <param name="dblFree">Amount of free space in bytes</param>
		/// <returns>Returns bytes</returns>
		[CLSCompliant(false)]
		public static ulong GetDriveSize(string strPath, ref ulong dblFree)
		{
			try
			{
				//
				// Get the root of the path without the trailing backslash
				//
				string path = Path.GetPathRoot(Path.GetFullPath(strPath));
				// The root comes back as "C:\" and is passed to the API as "C:". A UNC root has no
				// trailing backslash, and the API requires one, so it is added.
				if (path.StartsWith(@"\\"))
				{
					if (!path.EndsWith(@"\"))
						path += @"\";
				}
				else if (path.EndsWith(@"\"))
					path = path.Substring(0, path.Length - 1);
				ulong dblBytesAvailableToCaller = 0;
				ulong dblTotalNumberOfBytes = 0;
				// dblFree is written directly by the API call. When the call fails, whatever it
				// holds is left for the caller.
				int iOutput = GetDiskFreeSpaceEx(path, ref dblBytesAvailableToCaller, ref dblTotalNumberOfBytes, ref dblFree);
				//
				// return 0 if API call failed
				//
				if (iOutput != 1)
					return 0;
				return dblTotalNumberOfBytes;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Retrieve description of file type
		/// </summary>
		/// <param name="strExtension">.htm or htm</param>
		/// <returns>Returns description or extension + " File" if no descrptions exist</returns>
		public static string GetFileType(string strExtension)
		{
			RegistryKey classesRoot;
			RegistryKey rkSub = null;
			string strFileType = "";
			//
			// If no extension, then we return "System File"
			//
			if (strExtension == "")
				return "System File";
			//
			// Make sure extension has a period at the start
			//
			if (!strExtension.StartsWith("."))
				strExtension = "." + strExtension;
			try
			{
				//
				// Open Classes root key
				//
				classesRoot = Registry.ClassesRoot;
				//
				// Open extension established subkey
				//
				rkSub = classesRoot.OpenSubKey(strExtension);
				//
				// Get the type of extension
				//
				string strExtKey = rkSub.GetValue("").ToString();
				rkSub.Close();
				//
				// Open the extension type subkey under classes root
				//
				rkSub = classesRoot.OpenSubKey(strExtKey);
				//
				// Retrieve default value of this key, which contains the
				// description of the file type.
				//
				strFileType = rkSub.GetValue("").ToString();
				//
				// Close subkey
				//
				rkSub.Close();
				//
				// Close classes root key
				//
				classesRoot.Close();
				return strFileType;
			}
			catch
			{
				if (rkSub != null)
					rkSub.Close();
				//
				// Build a description from the extension
				//
				return strExtension.Replace(".","") + " File";
			}
		}
	}
}
