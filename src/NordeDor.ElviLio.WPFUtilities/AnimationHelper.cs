/*
 * Walks a FlowDocument in reading order to find the next paragraph or list item to animate. It
 * steps into lists rather than returning them, and skips empty paragraphs and list items nested
 * deeper than a requested level or deeper than five. FirstAnimatablePar starts the walk at the
 * document's first block, and each result is fed back into NextAnimatablePar. List order and depth
 * come from ListCrawler_NextListItem and getLevel in FlowDocumentHelper.
 */
using NordeDor.Common;
using System;
using System.Collections.Generic;
using System.Windows.Documents;

namespace NordeDor.ElviLio.WPFUtilities
{
    public static class AnimationHelper
    {
        /// <summary>
        /// A level counts the lists that enclose an item, so a top-level item is 1. With
        /// nOrderedLevel 0 only the cap of five applies; with 2, an item at level 3 is passed over.
        /// </summary>
        public static TextElement AnimationCrawler_NextAnimatablePar(this TextElement element, int nOrderedLevel)
        {
            TextElement next = null;
            try
            {
            	
	            // List is tested before Block because a List is also a Block and would otherwise
	            // be skipped instead of entered.
	            if (element is List)
	            {
	                List asList = element as List;
	                if (asList.ListItems.FirstListItem != null)
	                {
	                    next = asList.ListItems.FirstListItem;
	                }
	                else
	                {
	                    next = asList.NextBlock;
	                }
	            }
	            else if (element is Block)
	            {
	                Block asBlock = element as Block;
	                next = asBlock.NextBlock;
	            }
	            else if (element is ListItem)
	            {
	                ListItem asItem = element as ListItem;
	                ListItem nextItem = asItem.ListCrawler_NextListItem();
	                // && binds tighter than ||, so an item is skipped when it is deeper than
	                // nOrderedLevel (if that is positive) or deeper than 5.
	                while (nextItem != null && (nOrderedLevel > 0 && (nextItem.getLevel() > nOrderedLevel) || nextItem.getLevel() > 5))
	                {
	                    nextItem = nextItem.ListCrawler_NextListItem();
	                }
	                // When no qualifying item follows, the walk resumes after the list holding the
	                // current item, or after the nearest enclosing list that has a block after it.
	                if (nextItem != null)
	                    next = nextItem;
	                else
	                {
	                    List outerList = asItem.List;
	                    next = outerList.NextBlock;
	                    while (next == null && outerList.Parent is ListItem)
	                    {
	                        outerList = ((ListItem)outerList.Parent).List;
	                        next = outerList.NextBlock;
	                    }
	                }
	            }
	            else
	            {
	                Log.WriteError("Error in AnimationCrawler_NextAnimatablePar: unsupported TextElement passed in, returning null");
	                next = null;
	            }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                next = null;
            }
            finally
            {
	            // This runs after an exception too, but then next is null and nothing is done. A
	            // List result is entered again, and a paragraph with no inlines or a single empty
	            // Run is skipped by recursing from it.
	            if (next != null)
	            {
	                if (next is List)
	                {
	                    next = next.AnimationCrawler_NextAnimatablePar(nOrderedLevel);
	                }
	
	                else if (next is Paragraph)
	                {
	                    Paragraph tempPar = next as Paragraph;
	                    if (tempPar.Inlines.Count == 0 || (tempPar.Inlines.Count == 1 && tempPar.Inlines.FirstInline is Run && string.IsNullOrEmpty(((Run)tempPar.Inlines.FirstInline).Text)))
	                    {
	                        next = next.AnimationCrawler_NextAnimatablePar(nOrderedLevel);
	                    }
	                }
	            }
            }
            return next;
        }

        /// <summary>
        /// A document starting with a list yields its first item, or the walk's next step when that
        /// list has no items; an empty document yields null.
        /// </summary>
        public static TextElement AnimationCrawler_FirstAnimatablePar(this FlowDocument doc)
        {
            // Only a leading list is stepped into; an empty first paragraph is returned as is.
            TextElement first = doc.Blocks.FirstBlock;
            if (first is List)
                first = first.AnimationCrawler_NextAnimatablePar(0);
            return first;
        }
    }
}
