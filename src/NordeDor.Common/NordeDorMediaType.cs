using System;

namespace NordeDor.Common
{
	/// <summary>
	/// Summary description for NordeDorMediaType.
	/// </summary>
	public class NordeDorMediaType
	{
		// these are consts due the DataMinerObjects uses const for initialization
		// these cannot be changed it need to be the same as the NordeDor 5.0 version

		// Volatile Memory = 1  gone forever (Not saved to file)
		// Persistent Memory = 2 Saved to file
		public const int FLASH = 2;
	}
}
