namespace NordeDor.Common {
	/// <summary>
	/// The values are powers of two, yet NO_REASON is zero, so it cannot be tested as a bit within
	/// a combined value.
	/// </summary>
	public static class NoJoin {
		/// <summary>
		/// Unkown reason for not joining
		/// </summary>
		public const int NO_REASON = 0x0000;
		/// <summary>
		/// No session available to join
		/// </summary>
		public const int NO_VISION_SESSION = 0x0001;
		/// <summary>
		/// The user is either blocked or not available
		/// </summary>
		public const int BLOCKED_OR_INVALID_DUSER = 0x0002;
	}
}
