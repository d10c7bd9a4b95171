namespace NordeDor.Common {
	/// <summary>
	/// Handler type for NBSaveMsgEventHandler
	/// </summary>
	/// <param name="sender"></param>
	/// <param name="args"></param>
	public delegate void NBSaveMsgEventHandler(object sender, NBSaveMsgEventArgs args);
}
