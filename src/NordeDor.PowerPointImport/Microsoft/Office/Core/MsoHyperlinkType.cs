/*
 * Numbers the hyperlink kinds from 0, matching their COM integer values.
 */
namespace Microsoft.Office.Core
{
	public enum MsoHyperlinkType
	{
		msoHyperlinkRange = 0,
		msoHyperlinkShape = 1,
		msoHyperlinkInlineShape = 2
	} // MsoHyperlinkType
} // Microsoft.Office.Core
