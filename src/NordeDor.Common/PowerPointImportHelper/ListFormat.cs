using System.Collections.Generic;

namespace NordeDor.Common.PowerPointImportHelper
{
    /// <summary>
    /// Bullet kinds of a PowerPoint paragraph (values as in PowerPoint's PpBulletType).
    /// </summary>
    public enum ppBulletType
    {
        ppBulletUnnumbered = 1,
        ppBulletNumbered = 2,
        ppBulletPicture = 3
    }

    /// <summary>
    /// Numbering styles of a numbered PowerPoint list (values as in PowerPoint's
    /// PpNumberedBulletStyle).
    /// </summary>
    public enum ppNumberedListStyle
    {
        ppBulletAlphaLCPeriod = 0,
        ppBulletAlphaUCPeriod = 1,
        ppBulletArabicPeriod = 3,
        ppBulletRomanLCParenBoth = 4,
        ppBulletRomanLCParenRight = 5,
        ppBulletRomanLCPeriod = 6,
        ppBulletRomanUCPeriod = 7,
        ppBulletAlphaLCParenBoth = 8,
        ppBulletAlphaLCParenRight = 9,
        ppBulletAlphaUCParenBoth = 10,
        ppBulletAlphaUCParenRight = 11,
        ppBulletRomanUCParenBoth = 14,
        ppBulletRomanUCParenRight = 15
    }

    /// <summary>
    /// Bullet type and numbering style of one list item as read from the slide; List holds the
    /// item's nested list, if any.
    /// </summary>
    public class ListItemStyle
    {
        /// <summary>A ppBulletType value.</summary>
        public int ListType;
        /// <summary>A ppNumberedListStyle value.</summary>
        public int ListStyle;
        public ListFormatInfo List;
    }

    /// <summary>
    /// The formatting of one list on a slide, item by item.
    /// </summary>
    public class ListFormatInfo
    {
        public List<ListItemStyle> ListItems = new List<ListItemStyle>();
        /// <summary>The ppBulletType of the list as a whole.</summary>
        public int MasterListType;
    }
}
