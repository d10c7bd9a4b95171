namespace NordeDor.Demonstration
{
		/// <summary>
		/// Records which feature a demonstration belongs to: the vision feature, the monitor
		/// broadcast, the real-time screen view of a student (Receiver) or a class session.
		/// </summary>
		public enum DemoParent
		{
			VISION,
			Monitor,
			Receiver,
			NordeDor
		}
}
