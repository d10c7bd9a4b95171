/*
 * List of animation effects forming one sequence or group of a timeline.
 */
#region Using Directives

using System.Collections.Generic;
using Microsoft.Office.Interop.PowerPoint;

#endregion

namespace NordeDor.PowerPointImport
{
	public class NordeDorAnimationGroupCollection : List<NordeDorAnimationEffect> {}
}
