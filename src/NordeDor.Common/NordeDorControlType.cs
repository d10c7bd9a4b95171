namespace NordeDor.Common {
	/// <summary>
	/// Values have no explicit numbers, so they follow declaration order; adding entries anywhere
	/// but the end changes the stored value of the later ones.
	/// </summary>
	public enum NordeDorControlType {
		/// <summary>
		/// private notes
		/// </summary>
		PrivateNotes,

		/// <summary>
		/// Chat
		/// </summary>
		Chat,

		/// <summary>
		/// Film strip
		/// </summary>
		Filmstrip,

		/// <summary>
		/// Prepaired notes
		/// </summary>
		PreparedNotes,

		/// <summary>
		/// Participant list
		/// </summary>
		ParticipantList,

		/// <summary>
		/// Workstation list
		/// </summary>
		WorkstationList,

		/// <summary>
		/// Animation timeline
		/// </summary>
		AnimationTimeline,

		/// <summary>
		/// On Task indicator
		/// </summary>
		OnTask,

		None,

		Navigation,
		Roster,
		DocumentLock,
		InPlaceGradingContainer,
		Filters,
		DocumentHistory,
		ScreenCapture
	}
}
