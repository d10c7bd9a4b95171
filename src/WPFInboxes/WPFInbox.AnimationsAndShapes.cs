/*
 * Builds step-by-step reveal animations for objects on the current page and draws basic shapes as
 * ink strokes. Animating the selection takes an undo snapshot of the page's animation list, builds
 * Animation entries for each text box or image, and inserts them into that list.
 * getAnimationListForUI turns the list into grouped, cached text labels, and
 * SelectAnimatedObjectAtIndex maps a list position back to a canvas control. During preview or a
 * session, InsertAdvanceAnimation and AdvanceAllAnimations record AdvanceAnimation objects that
 * point at a step, and UpdateAnimations raises the enable events for stepping. Circles,
 * rectangles, lines and arrows are reduced to point arrays, and every one ends in a
 * DrawStrokeFromPoints overload, which adds a stroke to MyCanvas and calls createPenObject.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Ink;
using System.Windows.Media;

using NordeDor.Common;
using System.Windows.Threading;
using NordeDor.ElviLio.Graphics;
using System.Collections.ObjectModel;
using NordeDor.ElviLio.Enums;
using System.Collections.Generic;
using NordeDor.ElviLio.WPFUtilities;
using System.Linq;
using System.Windows.Documents;
using NordeDor.ElviLio;
using System.Text;
using System.IO;
using System.Collections;

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {

        #region Animation

        /// <summary>
        /// Gives every selected animatable element new animations of the given type, appended at
        /// the end of the page's list. The sequence is: commit pending edits, restore the
        /// selection, push an undo snapshot, run UnAnimateSelectedElements, add the new entries,
        /// then refresh the list. A single empty, unanimated text box takes an early exit that
        /// records no undo entry.
        /// </summary>
        public void AnimateSelectedElements(AnimationType animationType)
        {
            ReadOnlyCollection<UIElement> selectedElements = MyCanvas.GetSelectedElements();

            // The early exit applies only when exactly one element is selected and it is an empty
            // text box that has no animation yet.
            if (selectedElements.Count == 1)
            {
                foreach (UIElement element in selectedElements)
                {
                    if (element is NordeDorRichTextBox)
                    { 
                        NordeDorRichTextBox textBox = element as NordeDorRichTextBox;
                        if (textBox.IsEmpty && !textBox.HasAnimation)
                        {
                            // The animation is only queued when that box is the element the
                            // rich-text tool is editing; otherwise nothing happens at all.
                            if (localTool.activeRichText)
                            {
                                if (localTool.theActiveElement == textBox)
                                {
                                    // The entry goes on the text box's own AnimationList, not the
                                    // page's, with an empty UniqueID and no ObjectID set.
                                    textBox.AnimationList.Add(new Animation() 
                                    { 
                                        AnimationType = animationType, 
                                        UniqueID = Guid.Empty,
                                    });
                                }
                            }
                            
                            // Returns whether or not an entry was queued, so this case never
                            // reaches Commit, the undo snapshot or UpdateAnimationList.
                            return;
                        }
                    }
                }
            }

            // The selection read before Commit is applied again afterwards, because the loop below
            // reads GetSelectedElements a second time and must see the same elements.
            Commit();

            MyCanvas.Select(selectedElements);
            // ToList copies the list, so the inserts made below do not change the list held by the
            // undo entry. The Animation objects themselves are shared between the two lists.
            dScroll.addObject(new UndoAnimation()
            {
                AnimationList = dScroll.CurrentPage.AnimationList.ToList()
            }, dScroll.activePage);

            // This runs after the snapshot, so the undo entry still holds the list as it was
            // before any removal.
            UnAnimateSelectedElements();

            // Elements that are not IAnimatable are skipped without logging.
            foreach (System.Windows.UIElement element in MyCanvas.GetSelectedElements())
            {
                if (element is IAnimatable)
                {
                    AnimateItem(animationType, element as IAnimatable);
                }
            }
            UpdateAnimationList();

        }


        #region Animation Code
        /// <summary>
        /// Appends at the end of the list. The index passed equals AnimationCount, which passes the
        /// inclusive range check in AnimateItemStartingAt, so the call goes through AddAnimationAt.
        /// </summary>
        public void AnimateItem(AnimationType animationType, IAnimatable obj)
        {
            AnimateItemStartingAt(animationType, obj, dScroll.CurrentPage.AnimationCount);
        }

        /// <summary>
        /// Builds the animations for one object and inserts them at consecutive positions starting
        /// at index. For example, index 2 with three PageView paragraphs fills positions 2, 3 and
        /// 4. Objects that are neither a text box nor an image produce an empty list, and nothing
        /// is added.
        /// </summary>
        public void AnimateItemStartingAt(AnimationType animationType, IAnimatable obj, int index)
        {
            List<Animation> animationsToInsert = new List<Animation>();

            if (obj is NordeDorRichTextBox)
            {
                NordeDorRichTextBox rtb = (NordeDorRichTextBox)obj;

                // Flags the first RichText graphics object whose UniqueID matches the box. This is
                // the HasAnimation value that DrawTextBox later reads to make the box
                // non-selectable.
                foreach (GraphicsObject o in dScroll.CurrentPage.iList)
                {
                    if (o is RichText)
                    {
                        if (rtb.UniqueID.Equals(o.UniqueID))
                        {
                            ((RichText)o).HasAnimation = true;
                            break;
                        }
                    }
                }

                animationsToInsert = GenerateAnimationListFromTextBox(animationType, rtb);
            }
            else if (obj is NordeDorImage)
            {
                // Images only support Appear. Any other requested type is logged and replaced by
                // Appear, never rejected.
                if (animationType != NordeDor.ElviLio.Enums.AnimationType.Appear)
                {
                    Log.WriteError("Attempting to animate an image by some other means than appear: defaulting to appear");
                }
                Animation a = new Animation()
                    {
                        ObjectID = obj.UniqueID,
                        AnimationType = NordeDor.ElviLio.Enums.AnimationType.Appear,
                        UniqueID = System.Guid.NewGuid()
                    };
                animationsToInsert.Add(a);
            }

            foreach (Animation a in animationsToInsert)
            {
                // The range check includes AnimationCount, which is the append position. A
                // negative index, or one past the end, falls back to AddAnimation.
                if (index >= 0 && index <= dScroll.CurrentPage.AnimationCount)
                {
                    AddAnimationAt(a, index);
                }
                else
                {
                    AddAnimation(a);
                }
                // The index moves forward after each insert, so the entries keep the order in
                // which they were generated.
                index++;
            }
            
        }

        /// <summary>
        /// Returns an empty list for an empty box. PageView gives one animation per animatable
        /// paragraph, with Paragraph set to its 0-based ordinal. Appear gives one animation for the
        /// whole box. Each entry keeps the box's Xaml at that moment, so its label can be rebuilt
        /// later. Any other type is logged and yields nothing.
        /// </summary>
        private List<Animation> GenerateAnimationListFromTextBox(AnimationType animationType, NordeDorRichTextBox rtb)
        {
            List<Animation> returnList = new List<Animation>();
                
            if (!rtb.IsEmpty)
            {
                if (animationType == NordeDor.ElviLio.Enums.AnimationType.PageView)
                {
                    TextElement current = AnimationHelper.AnimationCrawler_FirstAnimatablePar(rtb.Document);
                    int index = 0;

                    while (current != null)
                    {
                        Animation anim = new Animation()
                        {
                            AnimationType = animationType,
                            UniqueID = System.Guid.NewGuid(),
                            Paragraph = index,
                            Xaml = rtb.Xaml,
                            ObjectID = rtb.UniqueID
                        };

                        returnList.Add(anim);

                        // getAnimationListForUI walks the same crawler with the animation's
                        // OrderedLevel. As long as the stored Xaml is unchanged, a Paragraph
                        // ordinal therefore resolves back to the same paragraph.
                        current = AnimationHelper.AnimationCrawler_NextAnimatablePar(current, anim.OrderedLevel);
                       
                        index++;
                    }
                }
                else if (animationType == NordeDor.ElviLio.Enums.AnimationType.Appear)
                {
                    
                    Animation anim = new Animation()
                    {
                        ObjectID = rtb.UniqueID,
                        UniqueID = System.Guid.NewGuid(),
                        AnimationType = animationType,
                        Xaml = rtb.Xaml,
                    };

                    returnList.Add(anim);
                }
                else
                {
                    Log.WriteError("Unsupported Animation type request");
                }
            }
            return returnList;
        }
        #endregion

        /// <summary>
        /// The setter acts only on a real change. It redraws the active page whether preview is
        /// being turned on or off.
        /// </summary>
        public bool PreviewAnimations
        {
            get { return b_PreviewAnimations; }
            set
            {
                if (b_PreviewAnimations != value)
                {
                    // Pending edits are committed before preview is switched on. Turning preview
                    // on resets the index to before the first step, and turning it off calls NextAnimationEnabledChangedEvent
                    // with false.
                    if (!b_PreviewAnimations)
                    {
                        Commit();
                    }

                    b_PreviewAnimations = value;

                    if (b_PreviewAnimations)
                    {
                        AnimationIndex = -1;
                    }
                    else
                    {
                        if (NextAnimationEnabledChangedEvent != null)
                        {
                            NextAnimationEnabledChangedEvent(false);
                        }
                    }
                    
                    dScroll.redrawbox(dScroll.activePage);
                }
            }
        }

        /// <summary>
        /// Groups consecutive animations with the same ObjectID into one inner list of labels,
        /// skipping objects in IgnoreAnimationList. For example, [A p0, A p1, B, A] gives [[A0,
        /// A1], [B], [A]]: a later run for the same object starts a new group. Any exception is
        /// logged, and an empty list is returned.
        /// </summary>
        public List<List<string>> getAnimationListForUI()
        {
            try
            {
                List<List<string>> returnList = new List<List<string>>();
                
                    Guid prevAnimObject = Guid.Empty;
                    List<string> processingList = new List<string>();

                    foreach (Animation a in dScroll.CurrentPage.AnimationList)
                    {
                        if (IgnoreAnimationList == null || !IgnoreAnimationList.Contains(a.ObjectID))
                        {

                            // prevAnimObject starts as Guid.Empty, so the first animation always
                            // opens a new group. The processing list is still empty at that point
                            // and is not added.
                            if (prevAnimObject != a.ObjectID)
                            {
                                if (processingList.Count > 0)
                                {
                                    returnList.Add(processingList);
                                    processingList = new List<string>();
                                }

                                prevAnimObject = a.ObjectID;       
                            }

                            // A label is computed only once and then cached on the animation. An
                            // empty result is neither cached nor added, so that animation has no
                            // entry, and group positions can then differ from positions in
                            // AnimationList.
                            if (String.IsNullOrEmpty(a.CachedTextRepresentation))
                            {
                                String animationText = string.Empty;

                                if (a.AnimationType == AnimationType.PageView)
                                {

                                    // AnimationTextBox is a scratch box that is reloaded with each
                                    // animation's saved Xaml, not with the live document.
                                    AnimationTextBox.Xaml = a.Xaml;

                                    TextElement current = AnimationHelper.AnimationCrawler_FirstAnimatablePar(AnimationTextBox.Document);

                                    int index = 0;

                                    // Steps forward Paragraph times from the first animatable
                                    // paragraph. For example, Paragraph 2 takes two
                                    // NextAnimatablePar calls. If the document runs out first,
                                    // current becomes null and the case is logged.
                                    while (index < a.Paragraph && current != null)
                                    {
                                        current = AnimationHelper.AnimationCrawler_NextAnimatablePar(current, a.OrderedLevel);
                                        index++;
                                    }

                                    if (current != null)
                                    {
                                        // For a list item, only the Run text of its first
                                        // paragraph is used. If that text is blank, "Inline
                                        // Object" is written once when an InlineUIContainer is
                                        // present.
                                        if (current is ListItem && ((ListItem)current).Blocks.FirstBlock is Paragraph)
                                        {
                                            StringBuilder builder = new StringBuilder();
                                            TextWriter writer = new StringWriter(builder);

                                            Paragraph p = (((ListItem)current).Blocks.FirstBlock) as Paragraph;

                                            foreach (var run in p.Inlines.OfType<Run>())
                                            {
                                                writer.Write(run.Text);
                                            }
                                            if (String.IsNullOrEmpty(builder.ToString().Trim()))
                                            {
                                                foreach (var item in p.Inlines.OfType<InlineUIContainer>())
                                                {
                                                    writer.Write("Inline Object");
                                                    break;
                                                }
                                            }

                                            animationText = builder.ToString();
                                        }
                                        else
                                        {

                                            // For other elements, the text is read by selecting
                                            // the element's content range in the scratch box.
                                            AnimationTextBox.Selection.Select(current.ContentStart, current.ContentEnd);
                                            animationText = AnimationTextBox.Selection.Text;

#region we also want to display inlineObjects
                                            // A blank paragraph that holds an inline UI container
                                            // is labelled "Inline Object", so it does not drop out
                                            // as an empty label.
                                            if (animationText != null && String.IsNullOrEmpty(animationText.Trim()))
                                            {
                                                if (current is Paragraph)
                                                {
                                                    var p = (current as Paragraph);
                                                    foreach (var item in p.Inlines.OfType<InlineUIContainer>())
                                                    {
                                                        animationText = "Inline Object";
                                                        break;
                                                    }
                                                }
                                            }
#endregion
                                        }
                                    }
                                    else
                                    {
                                        Log.WriteError("Paragraph not found when creating List of Animations for Gui");
                                    }

                                }
                                else
                                {
                                    // index counts only objects of the types listed in
                                    // GraphicsObjectIsAnimationListEnumerable, up to and including
                                    // the match, which makes "Object N" 1-based. For example,
                                    // [Image, other type, RichText, Image target] gives "Object
                                    // 3". The loop does not break, so with duplicate IDs the last
                                    // match wins.
                                    int index = 0;
                                    foreach (GraphicsObject go in dScroll.CurrentPage.iList)
                                    {
                                        if (GraphicsObjectIsAnimationListEnumerable(go))
                                        {
                                            index++;
                                        }
                                        if (a.ObjectID == go.UniqueID)
                                        {
                                            if (go is RichText)
                                            {
                                                // A RichText with an Appear animation is labelled
                                                // with the full text of its saved Xaml.
                                                AnimationTextBox.Xaml = a.Xaml;
                                                animationText = AnimationTextBox.Text;
                                            }
                                            else
                                            {
                                                animationText = "Object " + index.ToString();
                                            }
                                        }
                                    }

                                }

                                if (!String.IsNullOrEmpty(animationText))
                                {
                                    // Labels longer than 50 characters are cut to 50 and given
                                    // "...". For example, a 70-character text becomes 53
                                    // characters.
                                    if (animationText.Length > 50)
                                    {
                                        animationText = animationText.Remove(50) + "...";
                                    }
                                    a.CachedTextRepresentation = animationText;
                                    processingList.Add(animationText);
                                }

                            }
                            else
                            {
                                processingList.Add(a.CachedTextRepresentation);
                            }
                        }
                    }

                    if (processingList.Count > 0)
                    {
                        returnList.Add(processingList);
                    }
                
                return returnList;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return new List<List<string>>();
            }
        }

        /// <summary>
        /// Lists the types that count toward the "Object N" numbering in getAnimationListForUI.
        /// Other graphics objects are passed over when numbering.
        /// </summary>
        private static bool GraphicsObjectIsAnimationListEnumerable(GraphicsObject o)
        {
            return (o is RichText) || (o is AnswerBox || o is NordeDor.ElviLio.Graphics.Image
                || o is Link || o is NordeDor.ElviLio.Graphics.Table || o is TimeStamp || o is WebPanel || o is NordeDorEmbeddedPoll);
        }

        /// <summary>
        /// index is a position in the page's AnimationList, not in the grouped UI list. The method
        /// selects the control that the animation belongs to. Every failure is logged, and none is
        /// thrown.
        /// </summary>
        public void SelectAnimatedObjectAtIndex(int index)
        {
            try
            {
                List<Animation> animList = dScroll.CurrentPage.AnimationList;

                if (animList.Count > 0 && animList.Count > index)
                {
                    Guid uniqueId = animList[index].ObjectID;

                    UIElement element = (GetControl(uniqueId)) as UIElement;
                    if (element != null)
                    {
                        // DrawTextBox makes an animated text box non-selectable unless
                        // IsIgnoringAnimationIndex is set, so such boxes end up in the error
                        // branch here.
                        if (element is INordeDorControl && ((INordeDorControl)element).Selectable)
                        {
                            MyCanvas.Select(null, new UIElement[] { element });
                        }
                        else
                        {
                            Log.WriteError("Error in SelectAnimatedObjectAtIndex: cannot select a non-selectable control");
                        }
                    }
                    else
                    {
                        Log.WriteError("Error in SelectAnimatedObjectAtIndex: GetControl could not return the control with id:" + uniqueId);
                    }
                }
                else
                {
                    Log.WriteError("Error in SelectAnimatedObjectAtIndex: index " + index + " is outside the range of the list");
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }

        }

        /// <summary>
        /// Appear is always supported. PageView is refused as soon as any selected image is found.
        /// Every other type, or an empty selection, returns true.
        /// </summary>
        public bool SelectedObjectsSupportAnimationType(AnimationType animationType)
        {
            if (animationType == AnimationType.Appear)
            {
                return true;
            }
            IEnumerable<IAnimatable> elements = MyCanvas.GetSelectedElements().OfType<IAnimatable>();

            foreach (IAnimatable o in elements)
            {
                if (o is NordeDorImage && animationType == AnimationType.PageView)
                {
                    return false;
                }
            }
            return true;
        }


        #endregion
        /// <summary>
        /// The centre is the midpoint of start and end, and ptBox[1] holds half of (start - end) on
        /// each axis. The radius is the X half when the X difference is larger, and the Y half
        /// otherwise. For example, start (100,100) and end (40,60) give centre (70,80), halves
        /// (30,20) and radius 30. A negative radius still traces a circle of the same size.
        /// </summary>
        protected void DrawCircle(ref Circle o)
        {

            Point[] ptList = new Point[101];
            double fullCircle = 2.0 * Math.PI;
            Point[] ptBox = new Point[2];
            ptBox[0] = new Point((double)(o.ptStart.X - (o.ptStart.X - o.ptEnd.X) / 2), (double)(o.ptStart.Y - (o.ptStart.Y - o.ptEnd.Y) / 2));
            ptBox[1] = new Point((double)((o.ptStart.X - o.ptEnd.X) / 2), (double)((o.ptStart.Y - o.ptEnd.Y) / 2));
            double rad;

            if (o.ptStart.X - o.ptEnd.X > o.ptStart.Y - o.ptEnd.Y)
            {
                rad = ptBox[1].X;
            }
            else
            {
                rad = ptBox[1].Y;
            }
            // Uses 101 points for 100 equal steps around the circle. The last point comes back to
            // the angle of the first.
            for (int i = 0; i <= 100; ++i)
            {
                ptList[i].X = ptBox[0].X + rad * Math.Cos(fullCircle * (double)i / 100);
                ptList[i].Y = ptBox[0].Y + rad * Math.Sin(fullCircle * (double)i / 100);
            }
            // cos and sin of 2π do not come out exactly equal to the values at 0, so the last
            // point is copied from the first to make the outline close exactly.
            ptList[100].X = ptList[0].X;
            ptList[100].Y = ptList[0].Y;

            DrawStrokeFromPoints(ref ptList, true);

        }

        /// <summary>
        /// Walks the corners start, (startX,endY), end, (endX,startY) and back to start as one
        /// closed stroke. The one-argument overload gives it a square stylus tip.
        /// </summary>
        protected void DrawRectangle(ref Rectangle o)
        {


            Point[] ptBox = new Point[2];
            ptBox[0] = new Point((double)o.ptStart.X, (double)o.ptStart.Y);
            ptBox[1] = new Point((double)o.ptEnd.X, (double)o.ptEnd.Y);
            

            Point[] ptList = new Point[5];
            ptList[0] = new Point(ptBox[0].X, ptBox[0].Y);
            ptList[1] = new Point(ptBox[0].X, ptBox[1].Y);
            ptList[2] = new Point(ptBox[1].X, ptBox[1].Y);
            ptList[3] = new Point(ptBox[1].X, ptBox[0].Y);
            ptList[4] = new Point(ptBox[0].X, ptBox[0].Y);

            DrawStrokeFromPoints(ref ptList);

        }

        /// <summary>
        /// Wraps the base text box with this inbox's context menu, a cleared selection flag and
        /// event handlers. A null from the base, or any exception, gives null.
        /// </summary>
        protected override NordeDorRichTextBox DrawTextBox(ref RichText o)
        {
            try
            {
                // Call the base, to get the rich text
                NordeDorRichTextBox rtb = base.DrawTextBox(ref  o); 
                if (rtb == null)
                    return null;

                rtb.ContextMenu = cmTextBox;
                rtb.isSelected = false;

                // Animated boxes are made non-selectable unless IsIgnoringAnimationIndex is set,
                // so clicks on them do not start editing.
                if (o.HasAnimation && !IsIgnoringAnimationIndex)
                {
                    rtb.Selectable = false;
                }

                rtb.RichTextBoxSelectionChanged += new NordeDorRichTextBox.SelectionFontChangedHandler(RichTextBox_RichTextFontChanged);

                rtb.TextChanged += new TextChangedEventHandler(richTB_TextChanged);

                #region Set Text Box Visibility

                rtb.ChangeTextBarVisible += new NordeDorRichTextBox.TextBarVisibilityChangedEventHandler(callSetTextBarVisible);

                #endregion

                #region Caret Auto Scroll

                rtb.AutoScrollToCaret += new NordeDorRichTextBox.AutoScrollToCaretHandler(RichTextBox_AutoScrollToCaret);

                #endregion



                #region Context Menu Opened?

                rtb.ContextMenuOpening += new ContextMenuEventHandler(RichTextBox_ContextMenuOpening);

                #endregion

                #region IsKeyboardFocusChanged - has selection?

                rtb.IsKeyboardFocusedChanged += new DependencyPropertyChangedEventHandler(richTB_IsKeyboardFocusedChanged);


                rtb.RequestBlockDynamicRenderer += new NordeDorRichTextBox.RequestBlockDynamicRendererDelegate(Object_RequestBlockDynamicRenderer);

                #endregion

                return rtb;
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                return null;
            }
        }

        #region Animation Support
        /// <summary>
        /// Creates an advance for the next step and returns it, or returns null when no step is
        /// left. For example, with 3 steps and AnimationIndex 1, the advance points at step 2 by
        /// its UID.
        /// </summary>
        public AdvanceAnimation InsertAdvanceAnimation()
        {
            AdvanceAnimation aanim = null;

            Page p = dScroll.CurrentPage;

            // AnimationIndex points at the last step shown, so the next step to show is at
            // AnimationIndex + 1. The advance is recorded on the page and sent through NewObjectEvent only
            // during a session. Outside a session it is only drawn.
            if (AnimationIndex + 1 < p.AnimationCount)
            {
                Animation anim = p.AnimationList[AnimationIndex + 1];
                aanim = new AdvanceAnimation()
                {
                    PageNumber = dScroll.activePage,
                    AnimationGuid = anim.UID,
                    UniqueID = System.Guid.NewGuid()
                };
                if (dScroll.InSession)
                {
                    dScroll.CurrentPage.IsDirty = true;
                    if (NewObjectEvent != null)
                    {
                        NewObjectEvent(aanim, dScroll.activePage);
                    }
                    dScroll.addObject(aanim, dScroll.activePage);
                }
                DrawAdvanceAnimation(aanim);
            }
            else
            {
               Log.WriteError("Error in InsertAdvanceAnimation: Animation index goes past the last item in the list");
            }
            // AnimationIndex is read after DrawAdvanceAnimation has run. At or past the last step,
            // preview is ended by writing the field directly, which skips the property's Commit
            // and redraw. Next is disabled, and preview is re-enabled.
            if (AnimationIndex >= p.AnimationList.Count - 1)
            {
                if (NextAnimationEnabledChangedEvent != null)
                {
                    NextAnimationEnabledChangedEvent(false);
                }
                b_PreviewAnimations = false;
                if (PreviewAnimationEnabledChangedEvent != null)
                {
                    PreviewAnimationEnabledChangedEvent(true);
                }
            }
            return aanim;
        }

        /// <summary>
        /// In a session, makes sure the page ends with an advance to its last animation. One is
        /// added only when the most recent AdvanceAnimation in iList points elsewhere, or when
        /// there is none. Errors are logged so they never interrupt the session.
        /// </summary>
        public void AdvanceAllAnimations(Page pg)
        {
            try //we don't want to disrupt the session in any way if undo advance all animations go wrong somehow
            {
                if (pg.AnimationCount > 0 && dScroll.InSession) //only do this if we need to, i.e. we are animating a page
                {
                    List<AdvanceAnimation> advanceList = pg.iList.OfType<AdvanceAnimation>().ToList();
                    AdvanceAnimation lastAnim = advanceList != null && advanceList.Count > 0 ? advanceList[advanceList.Count -1] : null;

                    Animation lastPageAnimation = pg.AnimationList[pg.AnimationList.Count -1];
                    if ((lastAnim == null || lastAnim.AnimationGuid != lastPageAnimation.UID))
                    {
                        // Page numbers are 1-based. IndexOf returns -1 for a page that is not in
                        // the book, which becomes 0 and is logged.
                        int page = dScroll.Book.NBData.IndexOf(pg) + 1;

                        if (page > 0)
                        {
                            pg.IsDirty = true;
                            AdvanceAnimation aa = new AdvanceAnimation()
                            {
                                AnimationGuid = lastPageAnimation.UID,
                                UniqueID = System.Guid.NewGuid(),
                                PageNumber = page
                            };
                            dScroll.addObject(aa, page);
                            if (NewObjectEvent != null)
                            {
                                NewObjectEvent(aa, page);
                            }
                        }
                        else
                        {
                            Log.WriteError("Page in AdvanceAllAnimations not found in notebook.  Not sending anything.");
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }

        }

        /// <summary>
        /// Runs the base update first, then raises both enable events for the current page. Preview
        /// is offered whenever the page has any animation.
        /// </summary>
        protected override void UpdateAnimations()
        {
            base.UpdateAnimations();
            Page p = dScroll.CurrentPage;

            if (NextAnimationEnabledChangedEvent != null)
            {
                // NextAnimationEnabledChangedEvent is true only while previewing or in a session, when the page has steps and
                // some are still not shown.
                NextAnimationEnabledChangedEvent((PreviewAnimations || dScroll.InSession) && p.AnimationCount > 0 && AnimationIndex < p.AnimationList.Count - 1);
            }
            if (PreviewAnimationEnabledChangedEvent != null)
            {
                PreviewAnimationEnabledChangedEvent(p.AnimationCount > 0);
            }
        }
        #endregion

        #region Drawing Primitives
        /// <summary>
        /// A dashed line is drawn only when the straight-line tool is active and the dashed type is
        /// chosen. Everything else becomes one two-point stroke with a round tip.
        /// </summary>
        protected void DrawLine(ref Line o)
        {
            if (localTool.activeStraightLine && straightLineType == LineType.Dashed)
            {
                // Start and end group markers bracket the dash strokes so that together they form
                // one dashed line. Each marker is added to the page and passed to NewObjectEvent in the same
                // order as the strokes.
                NordeDor.ElviLio.Graphics.Group dashed = new Group(GroupType.StartDashed);

                dScroll.addObject(dashed, dScroll.activePage);
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(dashed, dScroll.activePage);
                }

                Point[] dPoints = new Point[] { new Point(), new Point() };
                // When GetNumDivisions returns 0, no dash is drawn, but both group markers are
                // still added and sent.
                int numDivisions = GetNumDivisions(o.ptStart.X, o.ptStart.Y, o.ptEnd.X, o.ptEnd.Y);

                if (numDivisions != 0)
                {
                    for (int i = 0; i <= numDivisions; i++)
                    {
                        // Each dash runs from division i to i+1 for even i, and odd divisions are
                        // left as gaps between the dashes.
                        if (i % 2 == 0)
                        {
                            dPoints[0] = new Point((o.ptStart.X + ((o.ptEnd.X - o.ptStart.X) / numDivisions) * i), (o.ptStart.Y + ((o.ptEnd.Y - o.ptStart.Y) / numDivisions) * i));
                            dPoints[1] = new Point((o.ptStart.X + ((o.ptEnd.X - o.ptStart.X) / numDivisions) * (i + 1)), (o.ptStart.Y + ((o.ptEnd.Y - o.ptStart.Y) / numDivisions) * (i + 1)));

                            // Dash segments use the square-tip overload, while the solid branch
                            // asks for a round tip.
                            DrawStrokeFromPoints(ref dPoints);
                        }
                    }
                }

                dashed = new Group(GroupType.EndDashed);
                dScroll.addObject(dashed, dScroll.activePage);
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(dashed, dScroll.activePage);
                }
            }
            else
            {
                
                Point[] points = new Point[2];

                points[0] = new Point((double)o.ptStart.X, (double)o.ptStart.Y);
                points[1] = new Point((double)o.ptEnd.X, (double)o.ptEnd.Y);
                DrawStrokeFromPoints(ref points,true);
            }
        }

        /// <summary>
        /// Computes the two barb ends of an arrowhead at the tip (x2,y2), writing them to px1/py1
        /// and px2/py2. A zero difference becomes 0.1, so neither difference is ever zero, Atan
        /// never divides by zero, and one of the four branches always applies.
        /// </summary>
        private void findArrowHeadCoords(ref int x1, ref int y1, ref int x2, ref int y2, ref int px1, ref int py1, ref int px2, ref int py2, int thickness)
        {
            double arrowLength;

            double xDiff;
            double yDiff;
            double slopeAngle = 0.0;
            if (x2 == x1)
            {
                xDiff = 0.1;
            }
            else
            {
                xDiff = x2 - x1;
            }

            if (y2 == y1)
            {
                yDiff = 0.1;
            }
            else
            {
                yDiff = y2 - y1;
            }

            // The barb length grows with the line's length and thickness. For example, a
            // horizontal 400-unit line with thickness 2 gives 10 + 30 + 4 = 44.
            arrowLength = 10 + Math.Sqrt(xDiff * xDiff + yDiff * yDiff) / 400 * 30 + thickness * 2;
            // slopeAngle points from the tip back toward the start. Atan alone gives a forward
            // direction when xDiff > 0, so π is added, and it already points back when xDiff < 0.
            if (xDiff > 0 && yDiff > 0)
            {
                slopeAngle = Math.Atan(yDiff / xDiff) + Math.PI;
            }

            else if (xDiff > 0 && yDiff < 0)
            {
                slopeAngle = Math.Atan(yDiff / xDiff) + Math.PI;
            }
            else if (xDiff < 0 && yDiff < 0)
            {
                slopeAngle = Math.Atan(yDiff / xDiff);
            }
            else if (xDiff < 0 && yDiff > 0)
            {
                slopeAngle = Math.Atan(yDiff / xDiff);
            }

            // The barbs are set 30° either side of the backward direction. For a line drawn to the
            // right at length 44, each barb ends about 38 units behind the tip and about 22 units
            // to one side.
            double angle1 = slopeAngle - Math.PI / 6;
            double angle2 = slopeAngle + Math.PI / 6;
            px1 = (int)(x2 + Math.Cos(angle1) * arrowLength);
            py1 = (int)(y2 + Math.Sin(angle1) * arrowLength);

            px2 = (int)(x2 + Math.Cos(angle2) * arrowLength);
            py2 = (int)(y2 + Math.Sin(angle2) * arrowLength);

        }

        /// <summary>
        /// Draws shaft and head as one stroke: start, tip, barb 1, back to the tip, then barb 2.
        /// The barb size uses the current drawing thickness, and any error is logged.
        /// </summary>
        protected void DrawArrow(ref Arrow o)
        {
            int p2X = 0;
            int p2Y = 0;

            int p1X = p2X;
            int p1Y = p2Y;

            int xStart;
            int yStart;
            int xEnd;
            int yEnd;

            Point[] points = new Point[5];
            try
            {
                xStart = o.ptStart.X;
                yStart = o.ptStart.Y;
                xEnd = o.ptEnd.X;
                yEnd = o.ptEnd.Y;

                findArrowHeadCoords(ref xStart, ref yStart, ref xEnd, ref yEnd, ref p1X, ref p1Y, ref p2X, ref p2Y, localTool.DrawingThickness);

                points[0] = new Point((double)xStart, (double)yStart);
                points[1] = new Point((double)xEnd, (double)yEnd);
                points[2] = new Point((double)p1X, (double)p1Y);
                points[3] = new Point((double)xEnd, (double)yEnd);
                points[4] = new Point((double)p2X, (double)p2Y);

                DrawStrokeFromPoints(ref points,true);
               

            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
        }

        /// <summary>
        /// Color and thickness are read from localTool when the call is made. FitToCurve is off, so
        /// the points are joined by straight segments. The stroke is added to the canvas before
        /// createPenObject is called for it.
        /// </summary>
        protected void DrawStrokeFromPoints(ref Point[] pts, bool useEllipseStylus)
        {
            DrawingAttributes dra = new DrawingAttributes();
            dra.FitToCurve = false;
            dra.Color = System.Windows.Media.Color.FromArgb(localTool.drawingColor.A, localTool.drawingColor.R, localTool.drawingColor.G, localTool.drawingColor.B);
            dra.Width = localTool.DrawingThickness;
            dra.Height = localTool.DrawingThickness;

            if (useEllipseStylus)
            {
                dra.StylusTip = System.Windows.Ink.StylusTip.Ellipse;
            }
            else
            {
                dra.StylusTip = System.Windows.Ink.StylusTip.Rectangle;

            }

            StylusPointCollection newSPC = new StylusPointCollection(pts);

            Stroke toAdd = new Stroke(newSPC, dra);
            toAdd.GetGeometry();

            MyCanvas.Strokes.Add(toAdd);
            createPenObject(toAdd);
        }

        /// <summary>
        /// Same as the other overload, except that the tip is always square and GetGeometry is not
        /// called.
        /// </summary>
        protected void DrawStrokeFromPoints(ref Point[] pts)
        {
            DrawingAttributes dra = new DrawingAttributes();
            dra.FitToCurve = false;
            dra.Color = System.Windows.Media.Color.FromArgb(localTool.drawingColor.A, localTool.drawingColor.R, localTool.drawingColor.G, localTool.drawingColor.B);
            dra.Width = localTool.DrawingThickness;
            dra.Height = localTool.DrawingThickness;
            dra.StylusTip = System.Windows.Ink.StylusTip.Rectangle;

            StylusPointCollection newSPC = new StylusPointCollection(pts);

            Stroke toAdd = new Stroke(newSPC, dra);

            MyCanvas.Strokes.Add(toAdd);
            createPenObject(toAdd);
        }
        #endregion
    }
}
