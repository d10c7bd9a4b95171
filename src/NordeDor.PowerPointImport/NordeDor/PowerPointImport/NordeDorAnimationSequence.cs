/*
 * List of effect groups, used for a timeline's interactive sequences.
 */
#region Using Directives

using System.Collections.Generic;
using Microsoft.Office.Interop.PowerPoint;

#endregion

namespace NordeDor.PowerPointImport
{
	public class NordeDorAnimationSequence : List<NordeDorAnimationGroupCollection> {}
}
