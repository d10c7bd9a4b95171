namespace NordeDor.Common {
	/// <summary>
	/// Values are implicit and ordinal, so reordering changes the numbers of every entry after the
	/// moved one.
	/// </summary>
	public enum PresenceDeterminer {
		/// <summary>
		/// From none
		/// </summary>
		NONE,
		/// <summary>
		/// From vision
		/// </summary>
		VISION_ONLY,
		/// <summary>
		/// From monitor
		/// </summary>
		MONITOR_ONLY,
		/// <summary>
		/// From vision and monitor
		/// </summary>
		VISION_AND_MONITOR,
		/// <summary>
		/// From vision or monitor
		/// </summary>
		VISION_OR_MONITOR,
		// The names the attendance window uses.
		vision = VISION_ONLY, monitor = MONITOR_ONLY, monitorAndVision = VISION_AND_MONITOR, monitorOrVision = VISION_OR_MONITOR
	}
}
