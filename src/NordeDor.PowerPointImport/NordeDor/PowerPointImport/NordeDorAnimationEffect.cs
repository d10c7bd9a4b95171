/*
 * Base type for one imported PowerPoint animation effect. It holds the shape identifiers, the
 * interop effect type, trigger and by-level setting, and the indent level, with defaults of
 * Appear, after-previous and first-level text. AnimationByLevelInteger turns the by-level setting
 * into a number that the converter compares with AnimationIndentLevel and copies into
 * OrderedLevel.
 */
#region Using Directives

using System;
using Microsoft.Office.Interop.PowerPoint;

#endregion

namespace NordeDor.PowerPointImport
{
	public abstract class NordeDorAnimationEffect 
	{
		#region Private Members
		/// <summary>
		/// Empty until set; the text and picture constructors that take arguments assign a new
		/// Guid, and the converter uses it as the native animation's UID.
		/// </summary>
		private Guid m_UniqueID = Guid.Empty;
		private Guid m_ObjectID = Guid.Empty;
		private NordeDorAnimationShapeType m_ShapeType = NordeDorAnimationShapeType.SHAPE;
		private MsoAnimEffect m_AnimationEffectType = MsoAnimEffect.msoAnimEffectAppear;
		private MsoAnimTriggerType m_AnimationTriggerType = MsoAnimTriggerType.msoAnimTriggerAfterPrevious;
		private MsoAnimateByLevel m_AnimationByLevel = MsoAnimateByLevel.msoAnimateTextByFirstLevel;
		private int m_AnimationIndentLevel = 1;
		private string m_PowerPointShapeName = string.Empty;
		private int m_PowerPointAnimationIndex = 1;
		#endregion

		#region Public Members

		public int PowerPointAnimationIndex 
		{
			get { return m_PowerPointAnimationIndex; }
			set { m_PowerPointAnimationIndex = value; }
		}
		public string PowerPointShapeName 
		{
			get { return m_PowerPointShapeName; }
			set { m_PowerPointShapeName = value; }
		}
		public Guid UniqueID 
		{
			get { return m_UniqueID; }
			set { m_UniqueID = value; }
		}
		public Guid ObjectID 
		{
			get { return m_ObjectID; }
			set { m_ObjectID = value; }
		}			
		public NordeDorAnimationShapeType ShapeType 
		{
			get { return m_ShapeType; }
			set { m_ShapeType = value; }
		}
		public MsoAnimEffect AnimationEffectType 
		{
			get { return m_AnimationEffectType; }
			set { m_AnimationEffectType = value; }
		}
		public MsoAnimTriggerType AnimationTriggerType 
		{
			get { return m_AnimationTriggerType; }
			set { m_AnimationTriggerType = value; }
		}
		public MsoAnimateByLevel AnimationByLevel 
		{
			get { return m_AnimationByLevel; }
			set { m_AnimationByLevel = value; }
		}
		/// <summary>
		/// Maps the first to fifth text levels to 1 through 5. Every other value, such as None,
		/// Mixed or the chart and diagram levels, gives 0, which the converter treats as no level
		/// limit up to indent 5.
		/// </summary>
		public int AnimationByLevelInteger
		{
			get 
			{
				int iRetVar = 0;
				switch (AnimationByLevel)
				{ 
					case MsoAnimateByLevel.msoAnimateTextByFirstLevel:
						iRetVar = 1;
						break;
					case MsoAnimateByLevel.msoAnimateTextBySecondLevel:
						iRetVar = 2;
						break;
					case MsoAnimateByLevel.msoAnimateTextByThirdLevel:
						iRetVar = 3;
						break;
					case MsoAnimateByLevel.msoAnimateTextByFourthLevel:
						iRetVar = 4;
						break;
					case MsoAnimateByLevel.msoAnimateTextByFifthLevel:
						iRetVar = 5;
						break;
					default:
						iRetVar = 0;
						break;
				}
				return iRetVar;
			}
		}
		public int AnimationIndentLevel 
		{
			get { return m_AnimationIndentLevel; }
			set	{ m_AnimationIndentLevel = value; }
		}
		#endregion
	}
}
