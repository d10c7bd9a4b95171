namespace NordeDor.Demonstration
{
		/// <summary>
		/// Windows Cursors
		/// </summary>
		public enum MyCursorConst : short
		{
			/// <summary>
			/// Negative so it can never clash with a known cursor; short keeps the stored value
			/// small.
			/// </summary>
			UNKNOWN = -1,
			/// <summary>
			/// Values are fixed and contiguous from 1; changing them shifts any stored or
			/// transmitted cursor code.
			/// </summary>
			ARROW = 1,
			IBEAM = 2,
			WAIT = 3,
			CROSS = 4,
			UPARROW = 5,
			SIZENWSE = 6,
			SIZENESW = 7,
			SIZEWE = 8,
			SIZENS = 9,
			SIZEALL = 10,
			NO = 11,
			HAND = 12,
			APPSTART = 13,
			/// <summary>
			/// NET values start at 15, just after the plain cursors, so new plain kinds cannot be
			/// added without renumbering.
			/// </summary>
			HELP = 14,
			NETAPPSTART = 15,
			NETARROW = 16,
			NETCROSS = 17,
			NETHAND = 18,
			NETHELP = 19,
			NETHSPLIT = 20,
			NETIBEAM = 21,
			NETNO = 22,
			NETNOMOVE2D = 23,
			NETNOMOVEHORIZ = 24,
			NETNOMOVEVERT = 25,
			NETPANEAST = 26,
			NETPANNE = 27,
			NETPANNORTH = 28,
			NETPANNW = 29,
			NETPANSE = 30,
			NETPANSOUTH = 31,
			NETPANSW = 32,
			NETPANWEST = 33,
			NETSIZEALL = 34,
			NETSIZENESW = 35,
			NETSIZENS = 36,
			NETSIZENWSE = 37,
			NETSIZEWE = 38,
			NETUPARROW = 39,
			NETVSPLIT = 40,
			NETWAIT = 41,
		}
}
