namespace NordeDor.Common
{
	/// <summary>
	/// Interface to be implemented by classes which wish to process NBSave events. The method will be
	/// invoked every time something is written to the network saves feed.
	/// </summary>
	public interface INBSaveEventSink
	{
		/// <summary>
		/// Method will be invoked every time something is written saved to the network saves feed
		/// </summary>
		/// <param name="o">the sender of the message</param>
		/// <param name="args">details of the save event</param>
		void HandleNBSaveEvent(object o, NBSaveMsgEventArgs args);
	}
}
