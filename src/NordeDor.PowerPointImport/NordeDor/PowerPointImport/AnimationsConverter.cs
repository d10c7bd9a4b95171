/*
 * Turns the main sequence of an intermediate animation timeline into a flat list of native
 * Animation objects, keeping only effects whose effect type and trigger appear in the lists filled
 * by the static constructor. A text shape becomes either one ONACTION animation or, when each of
 * its paragraphs has its own effect, a run of ONCLICK animations numbered 0, 1, 2 by a per-shape
 * counter. A picture effect that passes the filters maps to one ONACTION animation per object. The
 * counting helpers walk the same group collection repeatedly. As a side effect they flag repeated
 * paragraphs as duplicates, and the main loop relies on that flag to skip them.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using Microsoft.Office.Interop.PowerPoint;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.Enums;
using NordeDor.Common;

#endregion

namespace NordeDor.PowerPointImport
{
	public static class AnimationsConverter
	{
		#region Static Constructor

		/// <summary>
		/// Fills the four lookup lists once, before any member is first used; the converter only
		/// reads them afterwards, so supporting a new value means adding it in one of the Add
		/// methods below.
		/// </summary>
		static AnimationsConverter ()
		{
			AddSupportedAnimationEffects();
			AddSupportedAnimationTriggers();
			AddSupportedAnimationTextLevels ();
			AddSupportedAnimationShapesLevels ();
		}

		#endregion

        #region Expose Animation GUIDs

        /// <summary>
        /// NordeDorIntermediateAnimationTimeLine.ContainsSupportedAnimationEffects drops every
        /// effect whose UniqueID equals this value; because it is settable, changing it changes
        /// which effects that filter removes.
        /// </summary>
        private static System.Guid m_DiscardedAnimationGuid = new System.Guid("{0C5544AA-70AA-42a7-B292-7B59855DDA55}");
        public static System.Guid DiscardedAnimationGuid
        {
            get { return m_DiscardedAnimationGuid; }
            set { m_DiscardedAnimationGuid = value; }
        }

        #endregion

		#region Private Static Dictionaries

		/// <summary>
		/// Effect types the converter accepts; a text or picture effect whose AnimationEffectType
		/// is absent here produces no native animation.
		/// </summary>
		private static List<MsoAnimEffect> SUPPORTED_ANIMATION_EFFECT = new List<MsoAnimEffect>();

		/// <summary>
		/// Triggers the converter accepts; an effect with any other trigger is skipped entirely.
		/// </summary>
		private static List<MsoAnimTriggerType> SUPPORTED_ANIMATION_TRIGGER = new List<MsoAnimTriggerType>();

		/// <summary>
		/// Levels that let a text shape become ONCLICK: None plus the first to fifth text levels,
		/// the same values AnimationByLevelInteger maps to 0 through 5.
		/// </summary>
		private static List<MsoAnimateByLevel> SUPPORTED_ANIMATION_TEXT_LEVEL = new List<MsoAnimateByLevel>();

		private static List<MsoAnimateByLevel> SUPPORTED_ANIMATION_SHAPE_LEVEL = new List<MsoAnimateByLevel>();

        #endregion

		#region Populating Supported PowerPoint Animation Parameters
		private static void AddSupportedAnimationTextLevels ()
		{
			SUPPORTED_ANIMATION_TEXT_LEVEL.Add (MsoAnimateByLevel.msoAnimateLevelNone);
			SUPPORTED_ANIMATION_TEXT_LEVEL.Add (MsoAnimateByLevel.msoAnimateTextByFirstLevel);
			SUPPORTED_ANIMATION_TEXT_LEVEL.Add (MsoAnimateByLevel.msoAnimateTextBySecondLevel);
			SUPPORTED_ANIMATION_TEXT_LEVEL.Add (MsoAnimateByLevel.msoAnimateTextByThirdLevel);
			SUPPORTED_ANIMATION_TEXT_LEVEL.Add (MsoAnimateByLevel.msoAnimateTextByFourthLevel);
			SUPPORTED_ANIMATION_TEXT_LEVEL.Add (MsoAnimateByLevel.msoAnimateTextByFifthLevel);
		}

		private static void AddSupportedAnimationShapesLevels ()
		{
			SUPPORTED_ANIMATION_SHAPE_LEVEL.Add (MsoAnimateByLevel.msoAnimateLevelNone);
			SUPPORTED_ANIMATION_SHAPE_LEVEL.Add (MsoAnimateByLevel.msoAnimateLevelMixed);
			SUPPORTED_ANIMATION_SHAPE_LEVEL.Add (MsoAnimateByLevel.msoAnimateChartAllAtOnce);
			SUPPORTED_ANIMATION_SHAPE_LEVEL.Add (MsoAnimateByLevel.msoAnimateDiagramAllAtOnce);
		}

		private static void AddSupportedAnimationTriggers() 
		{
			SUPPORTED_ANIMATION_TRIGGER.Add(MsoAnimTriggerType.msoAnimTriggerAfterPrevious);
			SUPPORTED_ANIMATION_TRIGGER.Add(MsoAnimTriggerType.msoAnimTriggerOnPageClick);
			SUPPORTED_ANIMATION_TRIGGER.Add(MsoAnimTriggerType.msoAnimTriggerWithPrevious);
		}

		private static void AddSupportedAnimationEffects()
		{
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectAppear);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectBox);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectBlinds);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectCheckerboard);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectCircle);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectCrawl);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectDiamond);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectDissolve);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFlashOnce);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFly);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectPeek);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectPlus);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectRandomBars);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectRandomEffects);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectSplit);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectStrips);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectWedge);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectWheel);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectWipe);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectExpand);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFade);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFadedSwivel);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFadedZoom);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectAscend);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectCenterRevolve);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectGrowAndTurn);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectEaseIn);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectRiseUp);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectSpinner);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectStretch);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectUnfold);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectZoom);

			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectArcUp);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectBoomerang);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectBounce);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectCredits);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFlip);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFloat);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFold);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectGlide);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectLightSpeed);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectPinwheel);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectSling);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectSpiral);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectSwish);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectSwivel);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectWhip);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectBlast);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectThinLine);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectTransparency);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectVerticalGrow);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectStretchy);

			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectDescend);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectZip);

			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectShimmer);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectDesaturate);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFlashBulb);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectFlicker);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectGrowWithColor);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectLighten);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectDarken);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectTeeter);
			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectWave);

			SUPPORTED_ANIMATION_EFFECT.Add(MsoAnimEffect.msoAnimEffectColorReveal);
		}

		/// <summary>
		/// True when the object has two or more text effects in the group, counting every matching
		/// effect, including several on the same paragraph.
		/// </summary>
		private static bool ContainsMoreThanOneAssociatedTextAnimations(ref NordeDorAnimationGroupCollection inAnimationGroup, Guid inObjectID)
		{
			int iAssociatedTextAnimations = getCountOfAssociatedTextAnimations (ref inAnimationGroup, inObjectID);

			return iAssociatedTextAnimations > 1;
		}

		/// <summary>
		/// Counts distinct paragraphs rather than effects, and through getCountOfTextAnimations
		/// also marks repeated paragraphs as duplicates.
		/// </summary>
		private static bool ContainsMoreThanOneTextAnimations(ref NordeDorAnimationGroupCollection inAnimationGroup, Guid inObjectID)
		{
			int iTextAnimations = getCountOfTextAnimations (ref inAnimationGroup, inObjectID);

			return iTextAnimations > 1;
		}

		/// <summary>
		/// Counts every text effect for the object without deduplication; picture effects and
		/// effects of other objects are ignored.
		/// </summary>
		private static int getCountOfAssociatedTextAnimations (ref NordeDorAnimationGroupCollection inAnimationGroup, Guid inObjectID)
		{
			int cntText = 0;
			foreach (NordeDorAnimationEffect aAnimation in inAnimationGroup) 
			{
				if (aAnimation is NordeDorAnimationTextEffect && aAnimation.ObjectID == inObjectID) { 
					cntText += 1;
				}
			}
			return cntText;
		}

		/// <summary>
		/// Like getCountOfTextAnimations, but it ignores effects triggered with the previous one,
		/// so it counts only paragraphs that start on their own. For example, paragraph 1 on click
		/// with paragraphs 2 and 3 starting with previous gives 1.
		/// </summary>
		private static int getCountOfIndependentTextAnimations (ref NordeDorAnimationGroupCollection inAnimationGroup, Guid inObjectID)
		{
			int cntText = 0;
			List<int> paragraphs = new List<int>();
			foreach (NordeDorAnimationEffect aAnimation in inAnimationGroup) 
			{
				NordeDorAnimationTextEffect textAnimation = aAnimation as NordeDorAnimationTextEffect;
                if (textAnimation != null && textAnimation.ObjectID == inObjectID && aAnimation.AnimationTriggerType != MsoAnimTriggerType.msoAnimTriggerWithPrevious)
				{ 
					// The first effect seen for a paragraph, in collection order, is counted;
					// later ones for that paragraph are flagged so the converter skips them.
					if (!paragraphs.Contains(textAnimation.Paragraph))
					{	
						paragraphs.Add(textAnimation.Paragraph);
						cntText++;
					}
					else 
					{
						textAnimation.DuplicateTextEffect = true;
					}
				}
			}
			return cntText;
		}

		/// <summary>
		/// Returns the number of distinct paragraphs that have a text effect for the object.
		/// Effects on paragraphs 1, 2, 2 and 3 give 3 and flag the second paragraph-2 effect as a
		/// duplicate. The flag stays set on the shared effect object, so calling this changes later
		/// checks.
		/// </summary>
		private static int getCountOfTextAnimations (ref NordeDorAnimationGroupCollection inAnimationGroup, Guid inObjectID)
		{
			int cntText = 0;
			List<int> paragraphs = new List<int>();
			foreach (NordeDorAnimationEffect aAnimation in inAnimationGroup) 
			{
				NordeDorAnimationTextEffect textAnimation = aAnimation as NordeDorAnimationTextEffect;
                if (textAnimation != null && textAnimation.ObjectID == inObjectID)
				{ 
					if (!paragraphs.Contains(textAnimation.Paragraph))
					{	
						paragraphs.Add(textAnimation.Paragraph);
						cntText++;
					}
					else 
					{
						textAnimation.DuplicateTextEffect = true;
					}
				}
			}
			return cntText;
		}

		/// <summary>
		/// Counts on-click text effects for the object, with no paragraph deduplication.
		/// </summary>
		private static int getCountOfOnClickTextAnimations (ref NordeDorAnimationGroupCollection inAnimationGroup, Guid inObjectID)
		{
			int cntText = 0;
			foreach (NordeDorAnimationEffect aAnimation in inAnimationGroup) 
			{
				NordeDorAnimationTextEffect textAnimation = aAnimation as NordeDorAnimationTextEffect;
                if (textAnimation != null && textAnimation.ObjectID == inObjectID && textAnimation.AnimationTriggerType == MsoAnimTriggerType.msoAnimTriggerOnPageClick)
				{ 
					cntText += 1;
				}
			}
			return cntText;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Walks MainSequence once, in order, and returns the native animations in that same order.
		/// aObjectIDLevelMatch records objects already emitted as ONACTION, text or picture, so
		/// their later effects are ignored. aOnClickParagraphMatch holds the next paragraph number
		/// for each ONCLICK object. Any exception is logged and the animations built so far are
		/// returned, so a failure truncates the result rather than emptying it.
		/// </summary>
		public static List<Animation> ConvertToNativeNordeDorAnimationEffects(ref NordeDorIntermediateAnimationTimeLine inTimeline)
		{ 
			List<Animation> aNativeAnimationSequence = new List<Animation>();
			try
			{			
				// Create a dictionary of the Object IDs to match levels
                Dictionary<Guid, MsoAnimateByLevel> aObjectIDLevelMatch = new Dictionary<Guid, MsoAnimateByLevel>();
                // Per-object counter for ONCLICK paragraph numbering; a key being present also
                // marks that object as ONCLICK for its later effects.
                Dictionary<Guid, int> aOnClickParagraphMatch = new Dictionary<Guid,int>();

				foreach (NordeDorAnimationEffect inAnimationEffect in inTimeline.MainSequence)
				{                        
					// Objects already emitted as ONACTION are skipped here. ONCLICK objects are
					// never recorded in aObjectIDLevelMatch, so each of their effects reaches the
					// checks below.
					if (/* NordeDorAnimationEffect is a Text Animation */
						inAnimationEffect is NordeDorAnimationTextEffect 
						&& /* NordeDorAnimationEffect is a Text Animation with Supported Animation Effect */
						SUPPORTED_ANIMATION_EFFECT.Contains (inAnimationEffect.AnimationEffectType)
						&& /* Animation takes effect with a supported PowerPoint Animation Trigger */
						SUPPORTED_ANIMATION_TRIGGER.Contains (inAnimationEffect.AnimationTriggerType) 
						&& /* Haven't Already Handled this Object */
						!aObjectIDLevelMatch.ContainsKey (inAnimationEffect.ObjectID)
					)
					{
						NordeDorAnimationTextEffect aTextEffect = inAnimationEffect as NordeDorAnimationTextEffect;

						// Keep paragraph-by-paragraph on-click text animations
                        PreserveOnClickTextAnimations(ref inTimeline.MainSequence, ref aTextEffect);

						// A positive by-level value limits which indents are animated: with
						// second-level animation (2), indent 2 passes and indent 3 is skipped. A
						// level of 0, including after PreserveOnClickTextAnimations resets it to
						// None, allows indents up to 5. The duplicate flag was set by the counting
						// calls below during an earlier iteration for the same object, so only
						// repeats of an already seen paragraph are skipped.
						if ((aTextEffect.AnimationByLevelInteger > 0 && aTextEffect.AnimationIndentLevel <= aTextEffect.AnimationByLevelInteger
						     || aTextEffect.AnimationByLevelInteger == 0 && aTextEffect.AnimationIndentLevel <= 5) /* indent level lies within the animation level */
							&& /* Text effect is present */
							aTextEffect != null
							&& /* Text associated with Shape should not be empty */
							aTextEffect.DisplayXaml.Length > 0
							&& /* Text associate with Animation Effect is not a dupe */
							aTextEffect.DuplicateTextEffect != true
						)
						{ 
							// Create the new Native Animation
                            NordeDor.ElviLio.Graphics.Animation aNativeAnimation = new Animation();

                            // textAnimations counts the distinct paragraphs with effects for this
                            // object; independentTextAnimations counts only those not triggered
                            // with the previous effect. Both calls also flag duplicate paragraphs
                            // for the iterations that follow.
                            int textAnimations = getCountOfTextAnimations(ref inTimeline.MainSequence, aTextEffect.ObjectID);
                            int independentTextAnimations = getCountOfIndependentTextAnimations(ref inTimeline.MainSequence, aTextEffect.ObjectID);
                                        
                            // The object becomes ONCLICK only when this is paragraph 1, every
                            // paragraph has its own effect, and the number of independent starts
                            // is not exactly one. For example, three paragraphs with two triggered
                            // with previous give 1, so the object stays one ONACTION animation.
                            // The decision is not revisited: ONCLICK keeps the key, and ONACTION
                            // adds the object to aObjectIDLevelMatch.
                            if (!aOnClickParagraphMatch.ContainsKey(aTextEffect.ObjectID) && /* Variable AnimationType */
                                 SUPPORTED_ANIMATION_TEXT_LEVEL.Contains(aTextEffect.AnimationByLevel) && 
                                aTextEffect.Paragraph == 1 && 
                                textAnimations == aTextEffect.ParagraphCount &&
                                independentTextAnimations != 1
                                )
                            {
                                // Numbering for this object's ONCLICK animations starts at 0.
                                aOnClickParagraphMatch.Add(aTextEffect.ObjectID, 0);
                            }
                                
                            if (aOnClickParagraphMatch.ContainsKey(aTextEffect.ObjectID))
                            {
                                aNativeAnimation.AnimationType = ElviLio.Enums.AnimationType.ONCLICK;
                            }
                            else
                            {
                                aNativeAnimation.AnimationType = ElviLio.Enums.AnimationType.ONACTION;
                                // Recording the object here makes the outer filter drop every
                                // later effect of it, so the whole shape becomes this single
                                // animation.
                                aObjectIDLevelMatch.Add(aTextEffect.ObjectID, aTextEffect.AnimationByLevel);

                            }

                            aNativeAnimation.ObjectID = aTextEffect.ObjectID;

                            if (aNativeAnimation.AnimationType == ElviLio.Enums.AnimationType.ONCLICK)
                            {
                                // The post-increment hands out 0, 1, 2 in emission order. It
                                // counts emitted animations, so a skipped paragraph shifts the
                                // numbers after it instead of leaving a gap.
                                aNativeAnimation.Paragraph = aOnClickParagraphMatch[aTextEffect.ObjectID]++;
                            }
                            else
                            {
                                aNativeAnimation.Paragraph = 0;
                            }
						                                                         
							aNativeAnimation.Xaml = aTextEffect.DisplayXaml;
							aNativeAnimation.UID = aTextEffect.UniqueID.ToString();
							// This is 0 when PreserveOnClickTextAnimations has reset the level to
							// None.
							aNativeAnimation.OrderedLevel = aTextEffect.AnimationByLevelInteger;
							aNativeAnimationSequence.Add(aNativeAnimation);
						} // end text effect verified 
					} // end acceptable animation 
					else if (/* NordeDorAnimationEffect is a Picture Animation */
						inAnimationEffect is NordeDorAnimationPictureEffect 
						&& /* NordeDorAnimationEffect is a Picture Animation with Supported Animation Effect */
						SUPPORTED_ANIMATION_EFFECT.Contains (inAnimationEffect.AnimationEffectType)
						&& /* Animation takes effect with a supported PowerPoint Animation Trigger */
						SUPPORTED_ANIMATION_TRIGGER.Contains (inAnimationEffect.AnimationTriggerType)
						&& /* Haven't already handled this object */
						!aObjectIDLevelMatch.ContainsKey (inAnimationEffect.ObjectID)
					)
					{
						NordeDorAnimationPictureEffect aPictureEffect = inAnimationEffect as NordeDorAnimationPictureEffect;
                        // The picture is recorded like ONACTION text, so any further effect on the
                        // same object is ignored.
                        aObjectIDLevelMatch.Add(aPictureEffect.ObjectID, MsoAnimateByLevel.msoAnimateLevelNone);
						
						// Create the new Native Animation
						Animation aNativeAnimation = new Animation ();
						aNativeAnimation.AnimationType = ElviLio.Enums.AnimationType.ONACTION;
						aNativeAnimation.ObjectID = aPictureEffect.ObjectID;
						aNativeAnimation.UID = aPictureEffect.UniqueID.ToString ();
						aNativeAnimation.Paragraph = 0;
						aNativeAnimation.OrderedLevel = 0;						
						aNativeAnimationSequence.Add (aNativeAnimation);						
					}// end picture animation verified	
				}// end for each	
			}
			catch(Exception ex)
			{
				Log.WriteException(ex);
			}		

			return aNativeAnimationSequence;
		}


        /// <summary>
        /// Counts the object's on-click text effects. With at least two, one per paragraph (for
        /// example 4 of 4), it resets the level to None. AnimationByLevelInteger then becomes 0,
        /// which widens the indent check to 5, keeps the level inside
        /// SUPPORTED_ANIMATION_TEXT_LEVEL and stores OrderedLevel 0. The change is made on the
        /// shared effect object, so it persists after conversion.
        /// </summary>
        private static void PreserveOnClickTextAnimations(ref NordeDorAnimationGroupCollection inAnimationGroup, ref NordeDorAnimationTextEffect texteffect)
        {
            int textAnimations = getCountOfOnClickTextAnimations(ref inAnimationGroup, texteffect.ObjectID);
            if (textAnimations > 1 && textAnimations == texteffect.ParagraphCount)
            {
                texteffect.AnimationByLevel = MsoAnimateByLevel.msoAnimateLevelNone;
            }
        }

		#endregion
	}
}
