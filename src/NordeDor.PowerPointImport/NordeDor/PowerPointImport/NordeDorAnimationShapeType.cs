namespace NordeDor.PowerPointImport
{
	//
	// Summary:
	//     The types of the available shapes.
	public enum NordeDorAnimationShapeType
	{
		//
		// Summary:
		//     Callout shape.
		CALLOUT = 0,
		//
		// Summary:
		//     Comment shape.
		COMMENT = 1,
		//
		// Summary:
		//     Connector shape.
		CONNECTOR = 2,
		//
		// Summary:
		//     Curve shape.
		CURVE = 3,
		//
		// Summary:
		//     Label shape.
		LABEL = 4,
		//
		// Summary:
		//     Line shape.
		LINE = 5,
		//
		// Summary:
		//     Media object shape.
		MEDIAOBJECT = 6,
		//
		// Summary:
		//     Old embedded OLE object shape.
		OLDEOBJECT = 7,
		//
		// Summary:
		//     Picture shape.
		PICTURE = 8,
		//
		// Summary:
		//     Placeholder shape.
		PLACEHOLDER = 9,
		//
		// Summary:
		//     Polyline shape.
		POLYLINE = 10,
		//
		// Summary:
		//     Shape shape - No idea.
		SHAPE = 11,
		//
		// Summary:
		//     Table shape.
		TABLE = 12,
		//
		// Summary:
		//     TexBox shape.
		TEXTBOX = 13,
		//
		// Summary:
		//     Special Text Effect.
		TEXTEFFECT = 14,
		//
		// Summary:
		//     Title shape.
		TITLE = 15
	}
}
