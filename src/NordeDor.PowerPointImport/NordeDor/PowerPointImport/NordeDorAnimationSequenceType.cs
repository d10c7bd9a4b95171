namespace NordeDor.PowerPointImport
{
	//
	// Summary:
	//     Specifies a type of effect sequence.
	// Keeping with conventions from PowerPoint Marshalling.
	public enum NordeDorAnimationSequenceType
	{
		//
		// Summary:
		//     The effect is not in any sequence.
		NONE = 0,
		//
		// Summary:
		//     The effect is in the main sequence.
		MAIN = 1,
		//
		// Summary:
		//     The effect is in the interactive sequence.
		INTERACTIVE = 2
	}
}
