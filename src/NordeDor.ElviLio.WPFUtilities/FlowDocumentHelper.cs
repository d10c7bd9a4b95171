using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Documents;
using System.Windows.Markup;
using System.Windows;

namespace NordeDor.ElviLio.WPFUtilities
{
    /// <summary>
    /// This class adds many methods to the existing System.Windows.Document namespace, to be used in Whiteboard's flow document
    /// </summary>
    public static class FlowDocumentHelper
    {

        /// <summary>
        /// Null counts as neither bulleted nor numbered.
        /// </summary>
        public static bool IsBulletted(this List theList)
        {
            if (theList == null)
                return false;

            TextMarkerStyle thisMarker = theList.MarkerStyle;
            return (thisMarker == TextMarkerStyle.Disc || thisMarker == TextMarkerStyle.Circle || thisMarker == TextMarkerStyle.Box || thisMarker == TextMarkerStyle.Square);
        }

        public static bool IsNumbered(this List theList)
        {
            if (theList == null)
                return false;

            TextMarkerStyle thisMarker = theList.MarkerStyle;
            // Styles outside both sets, such as None, make both checks false.
            return (thisMarker == TextMarkerStyle.Decimal || thisMarker == TextMarkerStyle.LowerLatin || thisMarker == TextMarkerStyle.LowerRoman || thisMarker == TextMarkerStyle.UpperLatin || thisMarker == TextMarkerStyle.UpperRoman);
        }

        /// <summary>
        /// Copies only the listed formatting properties and Tag, never the items; Tag is shared by
        /// reference.
        /// </summary>
        public static List CloneList(this List listToClone)
        {
            return new List()
            {
                Margin = listToClone.Margin,
                MarkerOffset = listToClone.MarkerOffset,
                MarkerStyle = listToClone.MarkerStyle,
                Padding = listToClone.Padding,
                TextAlignment = listToClone.TextAlignment,
                Foreground = listToClone.Foreground,
                FontWeight = listToClone.FontWeight,
                FontStyle = listToClone.FontStyle,
                FontSize = listToClone.FontSize,
                FontFamily = listToClone.FontFamily,
                BorderThickness = listToClone.BorderThickness,
                Tag = listToClone.Tag,
            };
        }

        public static Inline CloneInline(this Inline inline)
        {
            // Saving to XAML and parsing it back gives a detached copy that can go into a
            // different parent.
            string xaml = XamlWriter.Save(inline);
            return XamlReader.Parse(xaml) as Inline;
        }

        public static ListItem CloneItem(this ListItem item)
        {
            // The child blocks are removed before serializing and then moved to the clone, so the
            // original item is left with none.
            List<Block> children = item.Blocks.ToList();
            item.Blocks.Clear();
            string xaml = XamlWriter.Save(item);
            ListItem clone = XamlReader.Parse(xaml) as ListItem;
            clone.Blocks.AddRange(children);
            return clone;
        }

        /// <summary>
        /// Sets the tags on the list.  The tag value corresponds to the index the slides use to identify the start number of the list.
        /// </summary>
        /// <param name="list"></param>
        public static void SetTag(this List list)
        {
            // A tag already set is kept, so a start index assigned earlier is not overwritten.
            if (list.Tag != null)
                return;

            switch (list.MarkerStyle)
            {
                // UpperLatin 1, LowerRoman 2, LowerLatin 3, Decimal 0; any other style leaves Tag
                // null.
                case TextMarkerStyle.UpperLatin:
                    list.Tag = 1;
                    break;
                case TextMarkerStyle.LowerRoman:
                    list.Tag = 2;
                    break;
                case TextMarkerStyle.LowerLatin:
                    list.Tag = 3;
                    break;
                case TextMarkerStyle.Decimal:
                    list.Tag = 0;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Moves every item of toAbsorb to the end of list and takes toAbsorb out of its parent's
        /// blocks.
        /// </summary>
        public static void Absorb(this List list, List toAbsorb)
        {
            if (list == null || toAbsorb == null)
                return;

            // remove from siblings
            BlockCollection siblings = toAbsorb.SiblingBlocks;
            // toAbsorb must already be in a block collection; SiblingBlocks would otherwise be
            // null.
            siblings.Remove(toAbsorb);

            // add toAbsorb's listitems to list at the correct position
            // add to both the logical ListItems list and the visual tree.
            List<ListItem> toAddList = toAbsorb.ListItems.ToList();
            foreach (ListItem item in toAddList)
            {
                // An item can have only one parent list, so it is taken out of its old list before
                // it is inserted.
                if (item.List != null)
                    item.List.ListItems.Remove(item);
                list.ListItems.Add(item);
            }
        }

        public static void AbsorbAtStart(this List list, List toAbsorb)
        {
            if (list == null || toAbsorb == null)
                return;

            // remove from siblings
            BlockCollection siblings = toAbsorb.SiblingBlocks;
            siblings.Remove(toAbsorb);

            // add toAbsorb's listitems to list at the correct position
            // add to both the logical ListItems list and the visual tree.
            // might need to clone because the listitem can't be in multiple places
            List<ListItem> toAddList = toAbsorb.ListItems.ToList();
            // Each clone goes before the old first item, so the absorbed items keep their original
            // order at the front.
            ListItem sameLevelItem = list.ListItems.FirstListItem;
            ListItem cloned;

            foreach (ListItem item in toAddList)
            {
                if (item.List != null)
                    item.List.ListItems.Remove(item);
                // The clone receives the item's child blocks, leaving the removed original empty.
                cloned = item.CloneItem();
                if (sameLevelItem == null)
                    list.ListItems.Add(cloned);
                else
                    list.ListItems.InsertBefore(sameLevelItem, cloned);
            }
        }

        /// <summary>
        /// True when block2 is block1 itself or nested inside it through list items or sections;
        /// tables are not searched.
        /// </summary>
        public static bool isInHere(this Block block1, Block block2)
        {
            if (block1.Equals(block2)) return true;
            if (block1 is List)
            {
                List someList = (List)block1;
                foreach (ListItem item in someList.ListItems)
                {
                    foreach (Block b in item.Blocks)
                    {
                        if (isInHere(b, block2))
                            return true;
                    }
                }
            }
            else if (block1 is Section)
            {
                Section sec = (Section)block1;
                foreach (Block b in sec.Blocks)
                {
                    if (isInHere(b, block2))
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Follows the last nested list of each last item down to the bottom, the item shown last
        /// under curr.
        /// </summary>
        public static ListItem GetDeepestLastListItem(ListItem curr)
        {
            List last = curr.Blocks.LastOrDefault(t => t is List) as List;
            if (last != null && last.ListItems.LastListItem != null)
                return GetDeepestLastListItem(last.ListItems.LastListItem);
            return curr;
        }
        
        /// <summary>
        /// Gathers each distinct List met while walking from fromItem up to and including toItem,
        /// in the order first met.
        /// </summary>
        public static List<List> RecursiveGetAllLists(ListItem fromItem, ListItem toItem)
        {
            List<List> returnableList= new List<List>();
            // A null toItem means walking to the deepest last item of fromItem's own list.
            if (toItem == null)
                toItem = GetDeepestLastListItem(fromItem.List.ListItems.LastListItem);
            
            while (fromItem != null)
            {
                if (fromItem.List != null && !returnableList.Contains(fromItem.List))
                    returnableList.Add(fromItem.List);
                if (fromItem == toItem)
                    break;
                fromItem = fromItem.ListCrawler_NextListItem();
            }
            return returnableList; 
        }

        /// <summary>
        /// Extension method for List Item.  Returns the next list item.
        /// </summary>
        /// <param name="curr">Current list item</param>
        /// <returns>Next list item</returns>
        public static ListItem ListCrawler_NextListItem(this ListItem curr)
        {
            return ListCrawler_NextListItem(curr, false);
        }


        /// <summary>
        /// Depth-first order: the first child item, then the next sibling, then the next item after
        /// an ancestor item. NoChildren stops a return to an ancestor from going back into its
        /// children.
        /// </summary>
        private static ListItem ListCrawler_NextListItem(ListItem curr, bool NoChildren)
        {
            if (curr == null)
                return null;

            List<List> childrenLists = curr.Blocks.OfType<List>().ToList();
            if (childrenLists.Count == 0 || NoChildren)
            {
                if (curr.NextListItem != null)
                    return curr.NextListItem;
                DependencyObject currParent = LogicalTreeHelper.GetParent(curr.List);
                // Only for a list nested in a list item: a list placed directly after it gives the
                // next item.
                if (!(currParent is FlowDocument || currParent is Table || currParent is Section))
                    for (Block thisBlock = curr.List; thisBlock != null; thisBlock = thisBlock.NextBlock)
                        if (thisBlock.NextBlock != null && thisBlock.NextBlock is List && ((List)thisBlock.NextBlock).ListItems.Count > 0)
                            return ((List)(thisBlock.NextBlock)).ListItems.FirstListItem;
                while (currParent != null && !(currParent is FlowDocument))
                {
                    if (currParent is ListItem)
                        return ListCrawler_NextListItem((ListItem)currParent, true);
                    else
                        currParent = LogicalTreeHelper.GetParent(currParent);
                }
            }
            else
                return childrenLists[0].ListItems.FirstListItem;
            return null;
        }

        /// <summary>
        /// Extension method for ListItem.  Gets the previous list item in the whiteboard's listitem path.
        /// </summary>
        /// <param name="curr">current list item</param>
        /// <returns>previous list item</returns>
        public static ListItem ListCrawler_PreviousListItem(this ListItem curr)
        {
            // The item before a previous sibling is the deepest last item under that sibling.
            if (curr.PreviousListItem != null)
            {
                ListItem previousListItem = curr.PreviousListItem;
                return GetDeepestLastListItem(previousListItem);
            }
            
            // With no previous sibling the item before is the enclosing list item, or null at the
            // top level.
            for (DependencyObject parent = curr.Parent; parent != null && !(parent is FlowDocument); parent = LogicalTreeHelper.GetParent(parent))
                if (parent is ListItem)
                    return parent as ListItem;
            return null;
        }

        /// <summary>
        /// Extension method for TextPointer.  Gets the parent FlowDocument object.
        /// </summary>
        /// <param name="pointer">The TextPointer reference</param>
        /// <returns>The FlowDocument parent</returns>
        public static FlowDocument GetDocument(this TextPointer pointer)
        {
            DependencyObject currParent = pointer.Parent;
            while (currParent != null && !(currParent is FlowDocument))
            {
                currParent = LogicalTreeHelper.GetParent(currParent);
            }
            return currParent as FlowDocument;
        }

        /// <summary>
        /// Returns the range of the entire document
        /// </summary>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static TextRange GetRange(this FlowDocument doc)
        {
            return new TextRange(doc.ContentStart, doc.ContentEnd);
        }

        /// <summary>
        /// Extension method for Double.
        /// This function converts a unit in Points (which NordeDor's native windows-forms-based UI used) to unit in WPF's Font's terms.
        /// </summary>
        /// <param name="points">font size in points</param>
        /// <returns>font size in WPF</returns>
        public static double ToWPFFont(this double points)
        {
            // Multiplies by 96/72 to turn points into WPF device-independent pixels; 12 pt gives
            // 16 + .01 = 16.01.
            return points * 4 / 3 + .01;
        }

        /// <summary>
        /// Extension method for Float.  
        /// This function converts a unit in Points (which NordeDor's native windows-forms-based UI used) to unit in WPF's Font's terms.
        /// </summary>
        /// <param name="points">font size in points</param>
        /// <returns>font size in WPF</returns>
        public static double ToWPFFont(this float points)
        {
            return points * 4d / 3d + .01;
        }

        /// <summary>
        /// Extension method for Int.  
        /// This function converts a unit in Points (which NordeDor's native windows-forms-based UI used) to unit in WPF's Font's terms.
        /// </summary>
        /// <param name="points">font size in points</param>
        /// <returns>font size in WPF</returns>
        public static double ToWPFFont(this int points)
        {
            return points * 4d / 3d + .01;
        }

        /// <summary>
        /// Extension method for Inline; returns the text inside an Inline object.
        /// </summary>
        /// <param name="inline">Inline object</param>
        /// <returns>string inside the Inline object</returns>
        public static string GetText(this Inline inline)
        {
            // Text of the whole element, start and end tags included in the range.
            TextRange range = new TextRange(inline.ElementStart, inline.ElementEnd);
            return range.Text;
        }

        /// <summary>
        /// Extension method for TextElement; returns the text inside an TextElement object (Paragraphs, Lists, Sections, Tables, and etc).
        /// </summary>
        /// <param name="element">TextElement object</param>
        /// <returns>string inside the TextElement object</returns>
        public static string GetText(this TextElement element)
        {
            TextRange range = new TextRange(element.ElementStart, element.ElementEnd);
            return range.Text;
        }

        /// <summary>
        /// Nearest enclosing Block, or null when the pointer is directly in the document.
        /// </summary>
        public static Block ParentBlock(this TextPointer ptr)
        {
            DependencyObject currParent = ptr.Parent;
            while (currParent != null && !(currParent is FlowDocument))
            {
                if (currParent is Block)
                    return currParent as Block;
                else
                    currParent = LogicalTreeHelper.GetParent(currParent);
            }
            return null;
        }

        public static List getList(this TextPointer startPointer)
        {
            //Safety check
            if (startPointer == null)
                return null;

            DependencyObject currParent = startPointer.Parent;

            // Ends at a FlowDocument, or at a null parent when the parents never reach one.
            while (currParent != null && !(currParent is FlowDocument))
            {
                if (currParent is List)
                {
                    List parentList = (List)currParent;

                    return parentList;
                }
                else
                    currParent = LogicalTreeHelper.GetParent(currParent);
            }
            return null;
        }

        /// <summary>
        /// NordeDor new feature.
        /// uses dependency object parent traversal to figure out how deeply
        /// nested a list item is.
        /// 
        /// 1: root level
        /// 2: first level
        /// 3: second level 
        /// </summary>
        /// <param name="currItem"></param>
        /// <returns></returns>
        public static int getLevel(this ListItem currItem)
        {
            // Counts enclosing Lists, so an item in a top-level list has level 1 and an item in a
            // list nested inside it has level 2.
            int currLevel = 0;
            DependencyObject parent = currItem;
            while (parent != null && !(parent is FlowDocument))
            {
                if (parent is List)
                    currLevel++;
                parent = LogicalTreeHelper.GetParent(parent);
            }
            return currLevel;
        }
    }
}
