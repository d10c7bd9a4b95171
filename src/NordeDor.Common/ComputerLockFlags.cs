namespace NordeDor.Common
{
	/// <summary>
	/// ComputerLockFlags is a combined set of flags describing which parts of the computer are locked.
	/// </summary>

	public struct ComputerLockFlags
	{
		public const int CLEAR = 0;
		public const int SCREEN = 0x0001;
		public const int MOUSE = 0x0002;
		public const int KEYBOARD = 0x0004;

		/// <summary>
		/// Lists a label for each locked part, joined by commas: "Attn-Scrn" for SCREEN and
		/// "Attn-Kb/Mouse" for KEYBOARD or MOUSE; CLEAR gives an empty string.
		/// </summary>
		public static string Message(int nFlags)
		{
			string strMessage = string.Empty;
			bool hasLabel = false;
			if ((nFlags & ComputerLockFlags.SCREEN) != 0)
			{
				strMessage += "Attn-Scrn";
				hasLabel = true;
			}
            if ((nFlags & (ComputerLockFlags.KEYBOARD | ComputerLockFlags.MOUSE)) != 0)
            {
                if (hasLabel)
                    strMessage += ",";
                strMessage += "Attn-Kb/Mouse";
                hasLabel = true;
            }
			return strMessage;
		}
	}

}
