namespace NordeDor.Common {
	/// <summary>
	/// Anything that has the properties NAME should feel free to implement this
	/// interface. This will force programmers to add NAME to whatever class they
	/// wish to use with the NAME of the other classes.
	/// </summary>
	public interface INAME {
		/// <summary>
		/// Common property that may be used across all implementations of INAME.
		/// I chose to make it all caps so that I could tell it was a reserved name.
		/// </summary>
		string NAME { get; }
	}
}
