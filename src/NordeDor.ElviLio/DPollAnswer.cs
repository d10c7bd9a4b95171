/*
 * Holds one poll choice as a short code and a long text, both written as XML attributes. Choices
 * are ordered by where their short code sits in a fixed rank string.
 */
#region Using directives

using System;
using System.Xml.Serialization;

#endregion

namespace NordeDor.ElviLio
{
    [Serializable]
    [XmlRoot(ElementName="DPA")]
    public class DPollAnswer : IComparable
    {
        /// <summary>
        /// The rank order is A to E, then T, F, Y, N, Z. An empty code or any code not found ranks
        /// -1.
        /// </summary>
        private const String order = "ABCDETFYNZ";
        private String m_short;
        private String m_long;

        #region Constructors

        public DPollAnswer()
        {
            m_long = "";
            m_short = "";
        }

        public DPollAnswer(String newShort, String newLong)
        {
            m_short = newShort;
            m_long = newLong;
        }

        #endregion

        #region Public Properties

        [XmlAttribute(AttributeName="SHRT")]
        public String ShortAnswer
        {
            get
            {
                return m_short;
            }
            set
            {
                m_short = value;
            }
        }

        [XmlAttribute(AttributeName = "LNG")]
        public String LongAnswer
        {
            get
            {
                return m_long;
            }
            set
            {
                m_long = value;
            }
        }

        #endregion

        public int CompareTo(object obj)
        {
            if (this == null)
                return -1;

            DPollAnswer d = obj as DPollAnswer;
            // Anything that is not a DPollAnswer, including null, sorts before this answer.
            if (d == null)
                return 1;

            return Rank(ShortAnswer).CompareTo(Rank(d.ShortAnswer));
        }

        private static int Rank(String s)
        {
            // IndexOf finds multi-letter codes as substrings, so "YN" ranks the same as Y.
            return s == "" ? -1 : order.IndexOf(s);
        }
    }
}
