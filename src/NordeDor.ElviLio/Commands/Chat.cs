/*
 * Holds one chat message's sender, receiver, text, quote, moderator flag, send code and display
 * height, and maps them to short attributes on a CHAT XML element. Each value lives in one private
 * field that both a public XmlIgnore property and a ser* attribute property read or write, so
 * setting the public property and XmlSerializer filling the attribute reach the same state. The
 * message and quote setters store null for blank input, so the public getters can then return
 * null. Copy returns a shallow clone, and both constructors tag the object as NordeDorType.Chat.
 */
using System;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// Chat message. The public properties are XML-ignored; the ser* properties carry the wire form
    /// and turn blank text into null, so empty attributes are left out.
    /// </summary>
    [XmlRoot(ElementName = "CHAT")]
    public class Chat : CommandsObject
    {
        /// <summary>
        /// The string fields start as empty strings so the name getters' Trim calls do not throw on
        /// a fresh object; serializing a fresh object leaves all four name attributes out.
        /// </summary>
        private string _sName = "";

        private string _sFName = "";

        private string _sID = "";

        private string _rName = "";

        private string _rID = "";

        private string _rFName = "";

        /// <summary>
        /// This field can become null through serMessage. For example, ChatMessage = "   " stores
        /// null, and afterwards both ChatMessage and serMessage return null.
        /// </summary>
        private string _message = "";

        private string _quote = "";

        private bool _isMod = false;

        /// <summary>
        /// Left at default(SCode) until a constructor or setter assigns it.
        /// </summary>
        private SCode _sendCode;

        /// <summary>
        /// The height and its validity flag are only stored and carried over the CH and HV
        /// attributes. Nothing in this class computes or checks them.
        /// </summary>
        private int _chatHeight = 0;

        private bool _heightIsValid = false;

        /// <summary>
        /// The setter goes through serSenderName, so this property and the serialized value share
        /// one field.
        /// </summary>
        [XmlIgnore]
        public string SenderName
        {
            get
            {
                return this._sName;
            }
            set
            {
                this.serSenderName = value;
            }
        }

        [XmlIgnore]
        public string SenderFullName
        {
            get
            {
                return this._sFName;
            }
            set
            {
                this.serSenderFullName = value;
            }
        }

        /// <summary>
        /// SenderID and ReceiverID skip the blank handling. An empty ID is written as an empty SID
        /// or RID attribute, and a null ID is omitted.
        /// </summary>
        [XmlIgnore]
        public string SenderID
        {
            get
            {
                return this._sID;
            }
            set
            {
                this._sID = value;
            }
        }

        [XmlIgnore]
        public string ReceiverName
        {
            get
            {
                return this._rName;
            }
            set
            {
                this.serReceiverName = value;
            }
        }

        [XmlIgnore]
        public string ReceiverFullName
        {
            get
            {
                return this._rFName;
            }
            set
            {
                this.serReceiverFullName = value;
            }
        }

        [XmlIgnore]
        public string ReceiverID
        {
            get
            {
                return this._rID;
            }
            set
            {
                this._rID = value;
            }
        }

        /// <summary>
        /// The setter routes through serMessage, so a whitespace-only value is stored as null and a
        /// null value throws.
        /// </summary>
        [XmlIgnore]
        public string ChatMessage
        {
            get
            {
                return this._message;
            }
            set
            {
                this.serMessage = value;
            }
        }

        [XmlIgnore]
        public string Quote
        {
            get
            {
                return this._quote;
            }
            set
            {
                this.serQuote = value;
            }
        }

        /// <summary>
        /// Moderator, SendCode, HeightIsValid and MessageHeight write their fields directly and
        /// share them with serModerator, serSendCode, serHeightValid and serChatHeight.
        /// </summary>
        [XmlIgnore]
        public bool Moderator
        {
            get
            {
                return this._isMod;
            }
            set
            {
                this._isMod = value;
            }
        }

        [XmlIgnore]
        public SCode SendCode
        {
            get
            {
                return this._sendCode;
            }
            set
            {
                this._sendCode = value;
            }
        }

        /// <summary>
        /// Setting MessageHeight does not change this flag, so callers must update the flag and the
        /// height separately.
        /// </summary>
        [XmlIgnore]
        public bool HeightIsValid
        {
            get
            {
                return this._heightIsValid;
            }
            set
            {
                this._heightIsValid = value;
            }
        }

        [XmlIgnore]
        public int MessageHeight
        {
            get
            {
                return this._chatHeight;
            }
            set
            {
                this._chatHeight = value;
            }
        }

        /// <summary>
        /// Blank or whitespace-only names are returned as null so XmlSerializer leaves the
        /// attribute out. If the field has been set to null, Trim throws here.
        /// </summary>
        [XmlAttribute(AttributeName = "SNME")]
        public string serSenderName
        {
            get
            {
                // Only the comparison uses the trimmed value. For example, "  " returns null and
                // the attribute is dropped, while " x " is returned untrimmed with its spaces.
                if (this._sName.Trim() == string.Empty)
                {
                    return null;
                }
                return this._sName;
            }
            set
            {
                this._sName = value;
            }
        }

        [XmlAttribute(AttributeName = "SFNM")]
        public string serSenderFullName
        {
            get
            {
                if (this._sFName.Trim() == string.Empty)
                {
                    return null;
                }
                return this._sFName;
            }
            set
            {
                this._sFName = value;
            }
        }

        /// <summary>
        /// The setter also stores null for whitespace-only input. Passing null itself makes Trim
        /// throw.
        /// </summary>
        [XmlAttribute(AttributeName = "MESS")]
        public string serMessage
        {
            get
            {
                // Unlike the name getters, this one tolerates a null field. A null field falls
                // through the check and is returned as null, so the MESS attribute is omitted.
                if (this._message != null && this._message.Trim() == string.Empty)
                {
                    return null;
                }
                return this._message;
            }
            set
            {
                string tst = value;
                // Non-blank input is stored exactly as given, untrimmed. For example, " hi " is
                // kept as " hi ".
                if (tst.Trim() == string.Empty)
                {
                    this._message = null;
                }
                else
                {
                    this._message = tst;
                }
            }
        }

        [XmlAttribute(AttributeName = "RNME")]
        public string serReceiverName
        {
            get
            {
                if (this._rName.Trim() == string.Empty)
                {
                    return null;
                }
                return this._rName;
            }
            set
            {
                this._rName = value;
            }
        }

        [XmlAttribute(AttributeName = "RFNM")]
        public string serReceiverFullName
        {
            get
            {
                if (this._rFName.Trim() == string.Empty)
                {
                    return null;
                }
                return this._rFName;
            }
            set
            {
                this._rFName = value;
            }
        }

        /// <summary>
        /// There is no blank-to-null mapping here, so the RID attribute is written whenever the
        /// field is non-null, even when it is empty.
        /// </summary>
        [XmlAttribute(AttributeName = "RID")]
        public string serReceiverID
        {
            get
            {
                return this._rID;
            }
            set
            {
                this._rID = value;
            }
        }

        /// <summary>
        /// The null check matters here because the setter can store null. Other ser* getters would
        /// throw on a null field.
        /// </summary>
        [XmlAttribute(AttributeName = "QTE")]
        public string serQuote
        {
            get
            {
                if (this._quote != null && this._quote.Trim() == string.Empty)
                {
                    return null;
                }
                return this._quote;
            }
            set
            {
                string tst = value;
                // Same rule as serMessage: blank input becomes null and anything else is stored as
                // given. This is why the getter checks for null before calling Trim.
                if (tst.Trim() == string.Empty)
                {
                    this._quote = null;
                }
                else
                {
                    this._quote = tst;
                }
            }
        }
        /// <summary>
        /// Read and written by XmlSerializer through the SCD attribute. It shares _sendCode with
        /// SendCode.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "SCD")]
        public SCode serSendCode
        {
            get
            {
                return this._sendCode;
            }
            set
            {
                this._sendCode = value;
            }
        }

        [XmlAttribute(AttributeName = "SID")]
        public string serSenderID
        {
            get
            {
                return this._sID;
            }
            set
            {
                this._sID = value;
            }
        }

        /// <summary>
        /// Has no blank handling; it maps the bool field straight to the MOD attribute.
        /// </summary>
        [XmlAttribute(AttributeName = "MOD")]
        public bool serModerator
        {
            get
            {
                return this._isMod;
            }
            set
            {
                this._isMod = value;
            }
        }

        [XmlAttribute(AttributeName = "CH")]
        public int serChatHeight
        {
            get
            {
                return this._chatHeight;
            }
            set
            {
                this._chatHeight = value;
            }
        }

        [XmlAttribute(AttributeName = "HV")]
        public bool serHeightValid
        {
            get
            {
                return this._heightIsValid;
            }
            set
            {
                this._heightIsValid = value;
            }
        }

        /// <summary>
        /// XmlSerializer needs this parameterless constructor to create the object before it
        /// assigns the attributes. Every other field keeps its initializer value.
        /// </summary>
        public Chat()
        {
            MyType = NordeDorType.Chat;
        }

        /// <summary>
        /// Names, message and quote go through the ser* setters, so they get the same blank
        /// handling as deserialized values. A null message or quote throws.
        /// </summary>
        public Chat(string sendName, string sendID, string sendFullName, string recvName, string recvID, string recvFullName, string message, string quote, bool isMod, SCode sendcode)
        {
            MyType = NordeDorType.Chat;
            this.serSenderName = sendName;
            // The IDs and the moderator flag are assigned to their fields directly, so a null ID
            // is accepted here, while a null message or quote throws.
            this._sID = sendID;
            this.serSenderFullName = sendFullName;
            this.serReceiverName = recvName;
            this._rID = recvID;
            this.serReceiverFullName = recvFullName;
            // A whitespace-only message or quote passed here is stored as null, the same as when
            // XML input is read.
            this.serMessage = message;
            this.serQuote = quote;
            this._isMod = isMod;
            _sendCode = sendcode;
        }

        public override CommandsObject Copy()
        {
            // MemberwiseClone copies every field, including inherited ones such as MyType, into a
            // new object. Strings are immutable, so assigning a new string on the copy leaves the
            // original unchanged.
            return (CommandsObject)this.MemberwiseClone();
        }
    }
}
