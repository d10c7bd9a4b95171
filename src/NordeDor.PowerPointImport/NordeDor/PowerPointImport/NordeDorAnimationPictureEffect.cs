/*
 * Animation effect for a picture shape. Both constructors set ShapeType to PICTURE, and the full
 * constructor also gives the effect a fresh UniqueID and copies the object, effect, trigger and
 * level.
 */
#region Using Directives

using System;
using Microsoft.Office.Interop.PowerPoint;

#endregion

namespace NordeDor.PowerPointImport
{
	public class NordeDorAnimationPictureEffect : NordeDorAnimationEffect
	{
		public NordeDorAnimationPictureEffect ()
		{
			ShapeType = NordeDorAnimationShapeType.PICTURE;
		}

		public NordeDorAnimationPictureEffect (Guid inObjectID, MsoAnimEffect inAnimationEffect, MsoAnimTriggerType inAnimationTriggerType, MsoAnimateByLevel inAnimationByLevel) : this ()
		{
			UniqueID = Guid.NewGuid ();
			ObjectID = inObjectID;
			AnimationEffectType = inAnimationEffect;
			AnimationTriggerType = inAnimationTriggerType;
			AnimationByLevel = inAnimationByLevel;
		}
	}
}
