/*
 * Provides a list of poll answers that keeps itself ordered as answers are added, plus a small
 * argument holder. SelfSortingList accepts only answers whose short form is a single character and
 * upper-cases that character. It places each answer at its sorted position by
 * DPollAnswer.CompareTo, and an answer that compares equal to an entry overwrites that entry's
 * long text. Positional writes through Insert or the indexer setter are refused, while removal,
 * lookup and enumeration go straight to the inner list.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.ElviLio
{
    [Serializable]
    [XmlRoot("POLLANS")]
    public class SelfSortingList : IList<DPollAnswer>
    {
        /// <summary>
        /// Backing list kept in CompareTo order by Add; no public member writes to a chosen
        /// position.
        /// </summary>
        private List<DPollAnswer> m_list;

        public SelfSortingList()
        {
            m_list = new List<DPollAnswer>();
        }

        public IEnumerator<DPollAnswer> GetEnumerator()
        {
            return m_list.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return m_list.GetEnumerator();
        }

        #region IList<DPollAnswer> Members

        public int IndexOf(DPollAnswer item)
        {
            return m_list.IndexOf(item);
        }

        public void Insert(int index, DPollAnswer item)
        {
            // Inserting at an index the caller picks could break the sort order, so it is refused.
            throw new NotSupportedException();
        }

        public void RemoveAt(int index)
        {
            m_list.RemoveAt(index);
        }

        [XmlAttribute("ANS")]
        public DPollAnswer this[int index]
        {
            get
            {
                return m_list[index];
            }
            set
            {
                // Refused for the same reason as Insert: setting a position directly would bypass
                // the ordering.
                throw new NotSupportedException();
            }
        }

        #endregion

        #region ICollection<DPollAnswer> Members

        public void Add(DPollAnswer item)
        {
            // Null, empty or multi-character short answers are dropped without error; for example
            // "a" is kept as "A", but "AB" is ignored.
            if (String.IsNullOrEmpty(item.ShortAnswer) || item.ShortAnswer.Length > 1)
                return;

            // This upper-cases the caller's own object as well, not only the stored entry.
            item.ShortAnswer = item.ShortAnswer.ToUpper();

            DPollAnswer newItem = new DPollAnswer(item.ShortAnswer, item.LongAnswer);
            for (int i = 0; i < m_list.Count; i++)
            {
                // The new answer is inserted before the first entry that sorts after it. An equal
                // entry only has its long answer replaced, so no duplicate is added.
                int comp = (newItem).CompareTo(m_list[i]);

                // if it's less than this item
                if (comp < 0)
                {
                    m_list.Insert(i, newItem);
                    return;
                }

                // if it equals this item
                if (comp == 0)
                {
                    m_list[i].LongAnswer = item.LongAnswer;
                    return;
                }

                // otherwise check next
            }
            // When the new answer sorts after every entry or the list is empty, the caller's item
            // itself is appended, whereas the inserts above store a copy.
            m_list.Add(item);
        }

        public void Clear()
        {
            m_list.Clear();
        }

        public bool Contains(DPollAnswer item)
        {
            return m_list.Contains(item);
        }

        public void CopyTo(DPollAnswer[] array, int arrayIndex)
        {
            m_list.CopyTo(array, arrayIndex);
        }

        [XmlIgnore]
        public int Count
        {
            get { return m_list.Count; }
        }

        /// <summary>
        /// Kept out of XML like Count. IsReadOnly reports false because Add and Remove still work.
        /// </summary>
        [XmlIgnore]
        public bool IsReadOnly
        {
            get { return false; }
        }

        public bool Remove(DPollAnswer item)
        {
            return m_list.Remove(item);
        }

        #endregion
    }

    /// <summary>
    /// Type defaults to SerializeFile until a caller sets it.
    /// </summary>
    public class NordeDorArgs
    {
        public NordeDorArgType Type;
        public NordeDorArgs()
        {
            Type = NordeDorArgType.SerializeFile;
        }
    }
}
