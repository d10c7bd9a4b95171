namespace NordeDor.Demonstration
{
		/// <summary>
		/// Records whether a demonstration was started from the vision or the monitor feature.
		/// </summary>
		public enum DemoParent
		{
			VISION,
			MONITOR
		}
}
