namespace NordeDor.ElviLio.Media
{
	/// <summary>
	/// type names for now because we might support more types down the road.
	/// </summary>
	public class MediaType
	{
		public const int NONE=0;
		/// <summary>
		/// These values match how the IntAudio and FlashAudio controls are selected; keep them
		/// unchanged, as the values may be stored or sent elsewhere.
		/// </summary>
		public const int INT_AUDIO=1;
		public const int FLASH=2;
		public const int REAL=3;
	}
}
