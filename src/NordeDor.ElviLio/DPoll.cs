/*
 * Models a poll question with its answer choices, anonymity flag and correct answer, and reads and
 * writes it as compact XML. Choices are DPollAnswer items in one list, filled from a string of
 * short codes through UseAnswers or one at a time through SetAnswer. The display text comes from
 * that list: if any choice has long text, each choice is listed with it, otherwise the codes are
 * folded into ranges such as "A-D, T/F".
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.IO;
using System.Xml;

namespace NordeDor.ElviLio
{
    [Serializable]
    [XmlRoot("DPOLL")]
    public class DPoll
    {
        /// <summary>
        /// Every query below walks this list in its stored order, so that order shapes
        /// GetMCAnswersString, GetCustomAnswerString and HighestRun, and the result of Equals.
        /// </summary>
        private SelfSortingList m_list = new SelfSortingList();
        private string m_question = String.Empty;

        private bool b_anonymous = false;
        private string m_CorrectAnswer = String.Empty;

        #region XmlSerialization for DPoll
        /// <summary>
        /// This will remove the need to supply the full answers to the list before
        /// exporting.
        /// </summary>
        /// <param name="strMCAnswers"></param>
        public void UseAnswers(string strMCAnswers)
        {
            // Null or empty adds nothing. Otherwise each character becomes its own answer with
            // empty long text and is appended after any answers already present, so "ABC" adds A,
            // B and C.
            if (!String.IsNullOrEmpty(strMCAnswers))
            {
                for (int x = 0; x < strMCAnswers.Length; x++)
                {
                    String temp = new string(strMCAnswers[x], 1);
                    m_list.Add(new DPollAnswer(temp, ""));
                }
            }
        }

        /// <summary>
        /// Sets the answers.
        /// </summary>
        /// <param name="ShortAnswer">The MC Response (ie. A, B, C)</param>
        /// <param name="FullAnswer">Full description of the answer (ie What is 1+1.  Answer F is "2")</param>
        public void SetAnswer(String ShortAnswer, String FullAnswer)
        {
            // Duplicates are kept: adding the same short code twice stores both, and GetAnswer
            // then returns the first one's text.
            m_list.Add(new DPollAnswer(ShortAnswer, FullAnswer));
        }

        /// <summary>
        /// Returns the answer of corresponding value
        /// </summary>
        /// <param name="ShortAnswer">The MC Response (ie A, B, C)</param>
        /// <returns></returns>
        public String GetAnswer(String ShortAnswer)
        {
            // The match on the short code is exact and case-sensitive. The first match wins, and
            // an unknown code returns an empty string rather than null.
            foreach (DPollAnswer qa in m_list)
            {
                if (qa.ShortAnswer == ShortAnswer)
                {
                    return qa.LongAnswer;
                }
            }
            return "";
        }

        public String GetMCAnswersString()
        {
            String results = "";

            foreach (DPollAnswer qa in m_list)
            {
                // The codes are joined with no separator, so answers A, B and T give "ABT", the
                // form that GetAllowedAnswerString parses.
                results += qa.ShortAnswer;
            }

            return results;
        }

        [XmlIgnore]
        public bool HasCustomAnswers
        {
            get
            {
                // Answers added by UseAnswers have empty long text, so a poll built only that way
                // reports false here.
                foreach (DPollAnswer qa in m_list)
                {
                    if (!String.IsNullOrEmpty(qa.LongAnswer))
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// Displays a list of the answers in 
        /// </summary>
        /// <returns></returns>
        public String GetCustomAnswerString()
        {

            StringBuilder sb = new StringBuilder();
            for (int x = 0; x < m_list.Count; x++)
            {
                DPollAnswer qa = m_list[x];
                // The last entry gets no newline, so A with "2" and B with "3" gives "A) 2", a
                // newline and "B) 3", with nothing trailing.
                sb.AppendFormat("{0}) {1}{2}", qa.ShortAnswer, qa.LongAnswer, x < (m_list.Count - 1) ? Environment.NewLine : "");
            }
            return sb.ToString();
        }

        public string GetAllowedAnswerString()
        {
            string str = GetMCAnswersString();
            string result = "";

            // Each special code is put at the front of result and then removed from str, so later
            // checks see only what remains. Because each is prepended, the final order is letters,
            // Y/N, T/F, Z.
            bool bOpinion = str.Contains("Z");
            if (bOpinion)
            {
                result = result.Insert(0, ", Z");
                str = str.Replace("Z", "");
            }

            // Y and N count only when they appear together and adjacent as "YN". A lone Y or N
            // adds nothing here.
            bool bYN = str.Contains("YN");
            if (bYN)
            {
                result = result.Insert(0, ", Y/N");
                str = str.Replace("YN", "");

            }

            bool bTF = str.Contains("T");
            if (bTF)
            {
                result = result.Insert(0, ", T/F");
                str = str.Replace("T", "");
            }

            // The longest run starting at A found anywhere in the remaining codes sets the range,
            // tested from A-F down to A-B. If there is no A, no letter range is added.
            if (str.Contains("A"))
            {
                if (str.Contains("ABCDEF"))
                {
                    result = result.Insert(0, "A-F");
                }
                else if (str.Contains("ABCDE"))
                {
                    result = result.Insert(0, "A-E");
                }
                else if (str.Contains("ABCD"))
                {
                    result = result.Insert(0, "A-D");
                }
                else if (str.Contains("ABC"))
                {
                    result = result.Insert(0, "A-C");
                }
                else if (str.Contains("AB"))
                {
                    result = result.Insert(0, "A-B");
                }
                else
                {
                    result = result.Insert(0, "A");
                }
            }
            // Every piece except the letter range was inserted with a leading ", ", so this
            // removes the separator left when there is no range. For example, "ABCDTZ" builds ",
            // Z", then ", T/F, Z", then "A-D, T/F, Z", while "TZ" ends as "T/F, Z".
            result = result.TrimStart(new char[] { ',', ' ' });            

            return result;
        }

        public string GetDisplayAnswerString()
        {
            if (HasCustomAnswers)
            {
                return GetCustomAnswerString();
            }
            else
            {
                return GetAllowedAnswerString();
            }
        }

        [XmlIgnore]
        public int Count
        {
            get
            {
                return m_list.Count;
            }
        }

        /// <summary>
        /// Reset all the properties of this poll.  If you only want to 
        /// remove the answers, use ClearAnswers
        /// </summary>
        public void Clear()
        {
            // CorrectAnswer keeps its value here.
            b_anonymous = false;
            m_question = "";
            m_list.Clear();
        }

        public void ClearAnswers()
        {
            m_list.Clear();
        }

        /// <summary>
        /// Creates a deep copy of the poll
        /// </summary>
        /// <returns>A copy of the poll</returns>
        public DPoll Copy()
        {
            // The answers are rebuilt through SetAnswer, so the copy gets its own list and
            // DPollAnswer objects, and later answer edits on either poll do not reach the other.
            DPoll extraPoll = new DPoll();

            extraPoll.Question = m_question;
            extraPoll.Anonymous = b_anonymous;
            extraPoll.CorrectAnswer = m_CorrectAnswer;
            foreach (DPollAnswer da in m_list)
            {
                extraPoll.SetAnswer(da.ShortAnswer, da.LongAnswer);
            }
            return extraPoll;
        }

        [XmlAttribute("CQ")]
        public String Question
        {
            get
            {
                return m_question;
            }
            set
            {
                m_question = value;
            }
        }

        [XmlArrayItem(typeof(DPollAnswer), ElementName = "ANS")]
        [XmlArray("CANS")]
        public SelfSortingList CustomAnswers
        {
            get
            {
                return m_list;
            }
            // This replaces the list reference itself, so the poll and the caller share the same
            // list object afterwards.
            set
            {
                m_list = value;
            }
        }

        [XmlAttribute("ANON")]
        public bool Anonymous
        {
            get
            {
                return b_anonymous;
            }
            set
            {
                b_anonymous = value;
            }
        }

        [XmlAttribute("CORA")]
        public String CorrectAnswer
        {
            get
            {
                return m_CorrectAnswer;
            }
            set
            {
                m_CorrectAnswer = value;
            }
        }

        [XmlIgnore]
        public bool HasTF
        {
            get
            {
                foreach (DPollAnswer d in m_list)
                {
                    // Only T is tested here.
                    if (d.ShortAnswer == "T")
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        [XmlIgnore]
        public bool HasYN
        {
            get
            {
                foreach (DPollAnswer d in m_list)
                {
                    // Only Y is tested here.
                    if (d.ShortAnswer == "Y")
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        [XmlIgnore]
        public bool HasZ
        {
            get
            {
                foreach (DPollAnswer d in m_list)
                {
                    if (d.ShortAnswer == "Z")
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// This will return the highest consecutive run of letters.
        /// ie if the string is "ABCDY", it will return D.  If the 
        /// string is ABCEFG, it will return C
        /// </summary>
        [XmlIgnore]
        public string HighestRun
        {
            get
            {
                string letter = "";

                // Requiring A first also guarantees that letter is set before the default branch
                // reads letter[0].
                if (m_list.Count > 0 && m_list[0].ShortAnswer == "A")
                {
                    for (int x = 0; x < m_list.Count; x++)
                    {
                        string currentShortAnswer = m_list[x].ShortAnswer;
                        switch (currentShortAnswer)
                        {
                            // These codes are skipped without ending the run, so "ABCDY" still
                            // ends at D.
                            case "T":
                            case "Y":
                            case "N":
                            case "Z":
                                break;

                            case "A":
                                letter = currentShortAnswer;
                                break;

                            default:
                                // The first characters are compared by code. After C, an E fails
                                // because C + 1 is D, and F and G fail too because letter stays at
                                // C, so "ABCEFG" gives C.
                                if (letter[0] + 1 == currentShortAnswer[0])
                                    letter = currentShortAnswer;
                                break;
                        }
                    }
                }
                return letter;
            }
        }

        #endregion

        #region Overrides

        public override bool Equals(object obj)
        {
            DPoll p = obj as DPoll;
            if (p == null)
            {
                return false;
            }
            else
            {
                bool equal = true;
                // Count is compared first so the loop below can index both lists without running
                // past either one.
                equal &= p.Question == this.Question 
                    && p.Anonymous == this.Anonymous 
                    && p.Count == this.Count
                    && p.CorrectAnswer == this.CorrectAnswer;
                if (equal)
                {
                    // Answers are compared by position, so the same answers in a different order
                    // make the polls unequal. The loop stops at the first mismatch.
                    for (int y = 0; (y < this.Count) && equal != false; y++)
                    {
                        equal &= p.CustomAnswers[y].ShortAnswer == this.CustomAnswers[y].ShortAnswer;
                        equal &= p.CustomAnswers[y].LongAnswer == this.CustomAnswers[y].LongAnswer;
                    }
                }
                return equal;
            }
        }

        public override int GetHashCode()
        {
            // Built from the same fields Equals compares, so equal polls give equal hash codes.
            unchecked
            {
                int hash = 17;
                hash = hash * 31 + (m_question == null ? 0 : m_question.GetHashCode());
                hash = hash * 31 + b_anonymous.GetHashCode();
                hash = hash * 31 + (m_CorrectAnswer == null ? 0 : m_CorrectAnswer.GetHashCode());
                // Only the answer count enters the hash, so polls that differ only in answer text
                // hash alike, which Equals allows.
                hash = hash * 31 + this.Count;
                return hash;
            }
        }

        #endregion

        #region Xml For Poll

        /// <summary>
        /// Writes a DPOLL element with CQ, ANON and CORA attributes, plus a CANS element holding
        /// one ANS element per answer, each with SHRT and LNG attributes.
        /// </summary>
        public static string xmlSerialize(DPoll poll)
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = null;

            // create XXmlWriterSettings strings
            XmlWriterSettings instanceSettings = new XmlWriterSettings();

            // remove xml declaration
            instanceSettings.OmitXmlDeclaration = true;

            // define base namespaces
            XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();

            // definehow the writer will write
            namespaces.Add(string.Empty, string.Empty);

            // create a writer based on the stringbuilder and xmlwritersettings
            writer = XmlWriter.Create(builder, instanceSettings);

            XmlSerializer ser = new XmlSerializer(typeof(DPoll));
            // The single empty prefix-namespace pair stops the serializer from adding its default
            // xsi and xsd declarations to the root.
            ser.Serialize(writer, poll, namespaces);

            return builder.ToString();
        }

        public static DPoll xmlDeserialize(string xml)
        {
            DPoll role = null;
            XmlSerializer ser = new XmlSerializer(typeof(DPoll));
            try
            {
                XmlTextReader reader = new XmlTextReader(new StringReader(xml));
                reader.XmlResolver = null;
                // With the resolver removed and DTDs prohibited, input containing a DOCTYPE makes
                // the read throw instead of loading outside content.
                reader.DtdProcessing = DtdProcessing.Prohibit;
                role = (DPoll)ser.Deserialize(reader);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return role;
        }
        #endregion
    }
}
