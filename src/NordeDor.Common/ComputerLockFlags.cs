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
		/// Yields at most one label: SCREEN takes precedence over KEYBOARD, and MOUSE alone gives
		/// an empty string.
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
            else if ((nFlags & ComputerLockFlags.KEYBOARD) != 0)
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
