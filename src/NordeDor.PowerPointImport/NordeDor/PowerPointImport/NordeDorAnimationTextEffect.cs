/*
 * Animation effect for one paragraph of a text shape, carrying the paragraph number and count plus
 * the text in plain, XAML and RTF form. The converter requires non-empty DisplayXaml and copies it
 * into the native animation.
 */
#region Using Directives

using System;
using Microsoft.Office.Interop.PowerPoint;

#endregion

namespace NordeDor.PowerPointImport
{
	public class NordeDorAnimationTextEffect : NordeDorAnimationEffect
	{
		#region Private Members
		/// <summary>
		/// Stays -1 until set, so an effect built with the parameterless constructor never matches
		/// the paragraph-1 test that starts ONCLICK numbering.
		/// </summary>
		private int m_Paragraph = -1;
		private int m_ParagraphCount = 0;
		private string m_DisplayText = string.Empty;
		private string m_DisplayXaml = string.Empty;
		private string m_DisplayRTF = string.Empty;
		/// <summary>
		/// The converter's counting helpers set this on the second and later effects for the same
		/// paragraph, and flagged effects produce no animation.
		/// </summary>
		private bool m_duplicateTextEffect = false;
		#endregion

		#region Public Members
		public NordeDorAnimationTextEffect ()
		{
			ShapeType = NordeDorAnimationShapeType.TEXTBOX;
		}

		public NordeDorAnimationTextEffect (int inParagraph, int inParagraphCount, Guid inObjectID, MsoAnimEffect inAnimationEffect, MsoAnimTriggerType inAnimationTriggerType, MsoAnimateByLevel inAnimationByLevel, int inAnimationIndentLevel) : this ()
		{
			Paragraph = inParagraph;
			ParagraphCount = inParagraphCount;
			UniqueID = Guid.NewGuid ();
			ObjectID = inObjectID;
			AnimationEffectType = inAnimationEffect;
			AnimationTriggerType = inAnimationTriggerType;
			AnimationByLevel = inAnimationByLevel;
			AnimationIndentLevel = inAnimationIndentLevel;
		}
		#endregion		

		#region Public Members
		public int Paragraph
		{
			get { return m_Paragraph; }
			set { m_Paragraph = value; }
		}
		public int ParagraphCount
		{
			get { return m_ParagraphCount; }
			set { m_ParagraphCount = value; }
		}
		public string DisplayText
		{
			get { return m_DisplayText; }
			set { m_DisplayText = value; }
		}
		public string DisplayXaml
		{
			get { return m_DisplayXaml; }
			set { m_DisplayXaml = value; }
		}
		public string DisplayRTF
		{
			get { return m_DisplayRTF; }
			set { m_DisplayRTF = value; }
		}
		public bool DuplicateTextEffect
		{ 
			get { return m_duplicateTextEffect; }
			set { m_duplicateTextEffect = value; }
		}
		#endregion
	}
}
