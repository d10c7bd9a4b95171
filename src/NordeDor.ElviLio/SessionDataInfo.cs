using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;						// XmlWriter
using System.Text;						// StringBuilder
using System.IO;
using System.Collections;				// ArrayList
using System.Runtime.InteropServices;	// DllImport
using System.Security.Permissions;
using NordeDor.ElviLio.Commands;
using NordeDor.Common;
using NordeDor.ElviLio.Controls;

using NordeDor.ElviLio.Graphics;

namespace NordeDor.ElviLio
{
	/// <summary>
	/// Summary description for SDat.
	/// </summary>
	[Serializable]
	[XmlRoot(ElementName="SDAT")]
	public class SessionDataInfo
	{
        /// <summary>
        /// Uses user type..toUserType
        /// </summary>
        public const int USE_USERTYPE		= 0X00000001; 
        /// <summary>
        /// Uses group type..m_Group
        /// </summary>
        public const int USE_GROUPTYPE		= 0X00000002; 
        /// <summary>
        /// Uses the pages ID..m_PNumber
        /// </summary>
        public const int USE_PNUMBER		= 0X00000004;
		/// <summary>
		/// Defaults to true. Since ISSA is always written, a loaded wrapper carries whatever value
		/// the sender had.
		/// </summary>
		private bool m_IsSessionActive = true;

		private string m_Originator;
		private object m_Obj;
		/// <summary>
		/// Starts out empty so that DataList is never null until a serialize call clears it for a
		/// non-list wrapper.
		/// </summary>
		private List<GraphicsObject> m_ObjList = new List<GraphicsObject>();
		private bool m_IsObjectList;
		private int m_PNumber;
		private int m_MyMID;
		private int m_Group;

		/// <summary>
		/// Not written to XML, like nToUserType and MyMID, so routing by user type is never carried
		/// in the message itself.
		/// </summary>
		[XmlIgnore()]
		public bool bVolatile = false;
		[XmlIgnore()]
		public int nToUserType;

		/// <summary>
		/// nToUserType values: ClientOnly sends an item only to the class's teachers
		/// (NordeDor.Common.UserType.TEACHER), as a submitted panel goes.
		/// </summary>
		public enum ToUserType { All = 0, ClientOnly = NordeDor.Common.UserType.TEACHER }

		/// <summary>
		/// Holds the message of the last serialize failure; loads do not set it.
		/// </summary>
		private string _Message = "";

		/// <summary>
		/// Constructor.
		/// </summary>
		public SessionDataInfo()
		{
		}

		public SessionDataInfo(bool isSession)
		{
			m_IsSessionActive = isSession;
		}

		/// <summary>
        /// Constructor
        /// </summary>
        /// <param name="originator">the ID of this node.</param>
        /// <param name="o">the nordedor object</param>
		public SessionDataInfo(string originator, object o)
		{
			m_Originator = originator;
			m_Obj = o;
			// Only this constructor and the args overload that chains to it set bVolatile; the
			// list constructors leave it false.
			bVolatile = IsVolatile(o);
		}

		/// <summary>
		/// Arguments struct
		/// </summary>
		public struct SessionDataArgs
		{
			public int dwMask;
			public int ToUserType;
			public int ToGroupID;
			public int PageNumber;
		}

		/// <summary>
		/// Only fields whose USE_ flag is set in dwMask are copied. For example, a mask of
		/// USE_GROUPTYPE | USE_PNUMBER (0x6) sets group and page but leaves nToUserType at 0.
		/// </summary>
		public SessionDataInfo(string originator, object o, SessionDataArgs args) : this(originator, o)
		{
			// Set group if the flag is set
			if (Convert.ToBoolean(args.dwMask & SessionDataInfo.USE_GROUPTYPE))
				this.m_Group = args.ToGroupID;
			// Set the page number if the flag is set
			if (Convert.ToBoolean(args.dwMask & SessionDataInfo.USE_PNUMBER))
				this.m_PNumber = args.PageNumber;
			// Set the to user type if the flag is set
			if (Convert.ToBoolean(args.dwMask & SessionDataInfo.USE_USERTYPE))
				this.nToUserType = args.ToUserType;
		}

		/// <summary>
        /// Constructor
        /// pNumber
        /// </summary>
		public SessionDataInfo(string originator, int pNumber, List<GraphicsObject> o)
		{
			m_Originator = originator;
			m_IsObjectList = true;
			m_PNumber = pNumber;
			// The caller's list is stored by reference, not copied, so later changes to it show up
			// here until the wrapper is serialized.
			m_ObjList = o;
		}

		/// <summary>
        /// Constructor
        /// </summary>
		public SessionDataInfo(string originator, List<GraphicsObject> o, SessionDataArgs args)
		{
			m_Originator = originator;
			m_IsObjectList = true;
			m_ObjList = o;

			// Set group if the flag is set
			if (Convert.ToBoolean(args.dwMask & SessionDataInfo.USE_GROUPTYPE))
				this.m_Group = args.ToGroupID;
			// Set the page number if the flag is set
			if (Convert.ToBoolean(args.dwMask & SessionDataInfo.USE_PNUMBER))
				this.m_PNumber = args.PageNumber;
			// Set the to user type if the flag is set
			if (Convert.ToBoolean(args.dwMask & SessionDataInfo.USE_USERTYPE))
				this.nToUserType = args.ToUserType;
		}

		private bool IsVolatile(object o)
		{
			if(o == null)
				return false;

			// Assumes any non-null item is a NordeDorObject; anything else throws
			// InvalidCastException in the constructor.
			NordeDorType dkType = ((NordeDorObject)o).MyType;

			// These item types are marked volatile. bVolatile is XmlIgnore, so it exists only on
			// the sending side and is false after a load.
			switch(dkType)
			{
				case NordeDorType.RemoveSubmissions:
				case NordeDorType.ShowMC:
                case NordeDorType.Frame:
                case NordeDorType.MediaClosed:
                case NordeDorType.GroupPointerCircle:
					return true;
			}

			return false;
		}

		/// <summary>
        /// Originator node.
        /// </summary>
		[XmlAttribute(AttributeName="ONER")]
		public string Originator
		{
			get{return m_Originator;}
			set{m_Originator = value;}
		}

		
		/// <summary>
        /// An object that implements the graphics object marker interface.
        /// </summary>
		[XmlElement(ElementName="RTEXT", Type=typeof(RichText))]
        [XmlElement(ElementName = "SHOWMC", Type = typeof(ShowMC))]
        [XmlElement(ElementName = "SMCO", Type = typeof(SetMCOptions))]
        [XmlElement(ElementName = "CTYP", Type = typeof(ChatTypeUpdate))]
        [XmlElement(ElementName = "STATUP", Type = typeof(StatusUpdate))]
        [XmlElement(ElementName = "MEDLTST", Type = typeof(MediaLateStart))]
        [XmlElement(ElementName = "CHAT", Type = typeof(Chat))]
        [XmlElement(ElementName = "AMAN", Type = typeof(AManagement))]
        [XmlElement(ElementName = "CNTL", Type = typeof(ParticipantControl))]
        [XmlElement(ElementName = "PTER", Type = typeof(Pointer))]
        [XmlElement(ElementName = "ASNC", Type = typeof(AutoSync))]
        [XmlElement(ElementName = "ANSB", Type = typeof(AnonSub))]
        [XmlElement(ElementName = "PBRWS", Type = typeof(PartBrowse))]
        [XmlElement(ElementName = "MSNC", Type = typeof(MBSync))]
        [XmlElement(ElementName = "SCFG", Type = typeof(SessionConfig))]
        [XmlElement(ElementName = "PAGE", Type = typeof(Page))]
        [XmlElement(ElementName = "ABOX", Type = typeof(AnswerBox))]
        [XmlElement(ElementName = "AROW", Type = typeof(Arrow))]
        [XmlElement(ElementName = "CRLE", Type = typeof(Circle))]
        [XmlElement(ElementName = "IMG", Type = typeof(Image))]
        [XmlElement(ElementName = "LINE", Type = typeof(Line))]
        [XmlElement(ElementName = "LINK", Type = typeof(Link))]
        [XmlElement(ElementName = "PEN", Type = typeof(Pen))]
        [XmlElement(ElementName = "PGNAV", Type = typeof(PageNav))]
        [XmlElement(ElementName = "RECT", Type = typeof(Rectangle))]
        [XmlElement(ElementName = "TBLE", Type = typeof(Table))]
        [XmlElement(ElementName = "DPNT", Type = typeof(DPoint))]
        [XmlElement(ElementName = "WEBPNL", Type = typeof(WebPanel))]
        [XmlElement(ElementName = "BKST", Type = typeof(BackSet))]
        [XmlElement(ElementName = "FLPI", Type = typeof(FilterPI))]
        [XmlElement(ElementName = "GRP", Type = typeof(Group))]
        [XmlElement(ElementName = "VNSNB", Type = typeof(ViewNonSessionNB))]
        [XmlElement(ElementName = "INPB", Type = typeof(InsertNewPageBefore))]
        [XmlElement(ElementName = "RMVSUB", Type = typeof(RemoveSubmissions))]
        [XmlElement(ElementName = "EDOB", Type = typeof(EditObj))]
        [XmlElement(ElementName = "DEOB", Type = typeof(DelObj))]
        [XmlElement(ElementName = "EDDE", Type = typeof(EditDet))]
        [XmlElement(ElementName = "TSTMP", Type = typeof(TimeStamp))]
        [XmlElement(ElementName = "CEOB", Type = typeof(ClrObj))]
        [XmlElement(ElementName = "DEMOMODE", Type = typeof(DemoMode))]
        [XmlElement(ElementName = "FRAME", Type = typeof(Frame))]
        [XmlElement(ElementName = "SC", Type = typeof(SharedControl))]
        [XmlElement(ElementName = "GPTC", Type = typeof(GroupPointerCircle))]
        [XmlElement(ElementName = "GPPM", Type = typeof(GroupPanelManagement))]
        [XmlElement(ElementName = "JGP", Type = typeof(GroupMode))]
        [XmlElement(ElementName = "ASTART", Type = typeof(StartAudio))]
        [XmlElement(ElementName = "DNN", Type = typeof(DefaultNotebookName))]
        [XmlElement(ElementName = "FSAVE", Type = typeof(ForceSave))]
        [XmlElement(ElementName = "ADVANI", Type = typeof(AdvanceAnimation))]
        [XmlElement(ElementName = "EPOLL", Type = typeof(NordeDorEmbeddedPoll))]
        [XmlElement(ElementName = "SHOWTIM", Type = typeof(ShowTimer))]
        [XmlElement(ElementName = "OTAM", Type = typeof(OnTaskStatusObject))]
        public object Data
        {
            get { return m_Obj; }
            set { m_Obj = value; }
        }//end Data

        /// <summary>
        /// A list of objects that implement the graphics object marker interface.
        /// </summary>
        [XmlArray(ElementName = "OLST")]
        [XmlArrayItem(ElementName = "RTEXT", Type = typeof(RichText))]
        [XmlArrayItem(ElementName = "ABOX", Type = typeof(AnswerBox))]
        [XmlArrayItem(ElementName = "AROW", Type = typeof(Arrow))]
        [XmlArrayItem(ElementName = "CRLE", Type = typeof(Circle))]
        [XmlArrayItem(ElementName = "IMG", Type = typeof(Image))]
        [XmlArrayItem(ElementName = "EPOLL", Type = typeof(NordeDorEmbeddedPoll))]
        [XmlArrayItem(ElementName = "LINK", Type = typeof(Link))]
        [XmlArrayItem(ElementName = "PEN", Type = typeof(Pen))]
        [XmlArrayItem(ElementName = "PGNAV", Type = typeof(PageNav))]
        [XmlArrayItem(ElementName = "RECT", Type = typeof(Rectangle))]
        [XmlArrayItem(ElementName = "TBLE", Type = typeof(Table))]
        [XmlArrayItem(ElementName = "WEBPNL", Type = typeof(WebPanel))]
        [XmlArrayItem(ElementName = "LINE", Type = typeof(Line))]
        [XmlArrayItem(ElementName = "GRP", Type = typeof(Group))]
        [XmlArrayItem(ElementName = "EDOB", Type = typeof(EditObj))]
        [XmlArrayItem(ElementName = "DEOB", Type = typeof(DelObj))]
        [XmlArrayItem(ElementName = "EDDE", Type = typeof(EditDet))]
        [XmlArrayItem(ElementName = "TSTMP", Type = typeof(TimeStamp))]
        [XmlArrayItem(ElementName = "CEOB", Type = typeof(ClrObj))]
        [XmlArrayItem(ElementName = "FRAME", Type = typeof(Frame))]
        public List<GraphicsObject> DataList
        {
            get { return m_ObjList; }
            set { m_ObjList = value; }
        }//end DataList

		/// <summary>
        /// The page ID
        /// </summary>
		[XmlAttribute(AttributeName="PNUM")]
		public int PanelNumber
		{
			get{return m_PNumber;}
			set{m_PNumber = value;}
		}

		/// <summary>
		/// in JNT_OBJECT_UPDATE_V1, there's a bool m_bIsObjectList;
		/// </summary>
		[XmlAttribute(AttributeName="ISOL")]
		public bool IsObjectList
		{
			get{return m_IsObjectList;}
			set{m_IsObjectList = value;}
		}

		[XmlAttribute(AttributeName="ISSA")]
		public bool IsSessionActive
		{
			get{return m_IsSessionActive;}
			set{m_IsSessionActive = value;}
		}

		[XmlIgnore()]
		public int MyMID
		{
			get{return m_MyMID;}
			set{m_MyMID = value;}
		}

		[XmlAttribute(AttributeName="GRP")]
		public string Group
		{
			// Group is written as a string attribute so that 0 returns null, and XmlSerializer
			// then omits GRP entirely; on read, a missing GRP leaves m_Group at 0. Any non-numeric
			// GRP text makes Convert.ToInt32 throw, which fails the whole load.
			get{return (m_Group == 0) ? null : m_Group.ToString();}
			set{m_Group = Convert.ToInt32(value);}
		}

        /// <summary>
        /// Serialize to a file path, or an XML string
        /// </summary>
        /// <param name="args"></param>
        public void Serialize(NordeDorSerializeArgs args)
        {
            XmlWriterSettings settings = null;

            switch (args.Type)
            {
                case NordeDorArgType.SerializeFile:
                    // SerializeToFile takes ownership of the stream and always closes it.
                    // File.Create overwrites an existing file, and any exception it throws is not
                    // caught here.
                    SerializeToFile(File.Create(args.Data));
                    break;
                case NordeDorArgType.SerializeString:
                    StringBuilder sb = new StringBuilder();
                    XmlWriter xmlWriter = null;
                    try
                    {
                        settings = new XmlWriterSettings();
                        // The server message is an XML fragment with no declaration; the file path
                        // keeps the declaration because it writes through XmlSerializer directly.
                        settings.OmitXmlDeclaration = true;
                        xmlWriter = XmlWriter.Create(sb, settings);
                        SerializeToServer(xmlWriter);
                        // ToString is called after SerializeToServer has closed the writer, so
                        // everything buffered has been flushed into sb. If serialization fails,
                        // args.Data is not set, _Message holds the error, and the exception is
                        // passed on to the caller.
                        args.Data = sb.ToString();
                    }//end try
                    catch (Exception xe)
                    {
                        Log.WriteException(xe);
                        _Message = xe.Message;
                        throw;
                    }//end catch
                    finally
                    {
                        // SerializeToServer has already closed this writer; closing an XmlWriter
                        // twice is allowed. If XmlWriter.Create threw, xmlWriter is null here.
                        xmlWriter.Close();
                    }//end finally
                    break;
            }//end switch

        }//end Serialize

        private void SerializeToFile(FileStream fs)
        {
            XmlSerializer sdatSer = null;
            try
            {
                sdatSer = new XmlSerializer(this.GetType());

                // Same as the server path: drops OLST from the file for single-item wrappers, and
                // leaves DataList null on this instance afterwards.
                if (!this.m_IsObjectList)
                    this.m_ObjList = null;

                sdatSer.Serialize(fs, this);
            }//end try
            catch (Exception xe)
            {
                Log.WriteException(xe);
                _Message = xe.Message;
                throw;
            }//end catch
            finally
            {
                fs.Close();
            }//end finally
        }

        private void SerializeToServer(XmlWriter writer)
        {
            XmlSerializer sdatSer = null;
            XmlSerializerNamespaces xsn = null;

            try
            {
                sdatSer = new XmlSerializer(this.GetType());
                xsn = new XmlSerializerNamespaces();
                // An empty prefix-to-namespace pair stops the serializer from adding the xmlns:xsi
                // and xmlns:xsd declarations, keeping the message text short.
                xsn.Add(String.Empty, String.Empty);

                // Nulling the list makes XmlSerializer omit the OLST element for single-item
                // messages. This changes the instance itself, so after serializing, DataList stays
                // null for a non-list wrapper.
                if (!this.m_IsObjectList)
                    this.m_ObjList = null;

                sdatSer.Serialize(writer, this, xsn);
            }//end try
            catch (Exception xe)
            {
                Log.WriteException(xe);
                _Message = xe.Message;
                throw;
            }//end catch
            finally
            {
                writer.Close();
            }//end finally
        }//end SerializeToServer

        /// <summary>
        /// Reads a wrapper from a file path or from server message text, depending on args.Type.
        /// </summary>
        public static SessionDataInfo Load(NordeDorLoadArgs args)
        {
            switch (args.Type)
            {
                case NordeDorArgType.SDLoadFile:
                    // LoadFromFile closes this stream. A null result means the XML could not be
                    // read; an exception from File.OpenRead itself is not caught.
                    return LoadFromFile(File.OpenRead(args.Data));
                case NordeDorArgType.SDLoadServer:

                    XmlReader reader = null;
                    SessionDataInfo sdatOut = null;
                    try
                    {
                        // Any failure is logged and null is returned, so callers must check for
                        // null. Unknown elements and attributes do not cause a failure.
                        reader = XmlReader.Create(new StringReader(args.Data));

                        sdatOut = LoadFromServer(reader);
                    }
                    catch (Exception xe)
                    {
                        Log.WriteException(xe);
                    }//end catch
                    finally
                    {
                        reader.Close();
                    }//end finally
                    return sdatOut;
            }//end swithc
            // Any other arg type produces no wrapper.
            return null;
        }//end Load

        private static SessionDataInfo LoadFromFile(FileStream fs)
        {
            XmlSerializer sdatSer = null;
            SessionDataInfo sdatOut = null;
            try
            {
                sdatSer = new XmlSerializer(typeof(SessionDataInfo));
                // Unknown attributes and elements are ignored rather than failing the load, so
                // tags that this build does not know are dropped silently.
                sdatSer.UnknownAttribute +=
                    new XmlAttributeEventHandler(Ser_UnknownAttribute);
                sdatSer.UnknownElement +=
                    new XmlElementEventHandler(Ser_UnknownElement);

                sdatOut = (SessionDataInfo)sdatSer.Deserialize(fs);
            }//end try
            catch (Exception xe)
            {
                Log.WriteException(xe);
            }//end catch
            finally
            {
                fs.Close();
            }//end finally
            return sdatOut;
        }//end LoadFromFile

        private static SessionDataInfo LoadFromServer(XmlReader reader)
        {
            XmlSerializer sdatSer = null;
            SessionDataInfo sdatOut = null;
            try
            {
                sdatSer = new XmlSerializer(typeof(SessionDataInfo));
                sdatSer.UnknownAttribute +=
                    new XmlAttributeEventHandler(Ser_UnknownAttribute);
                sdatSer.UnknownElement +=
                    new XmlElementEventHandler(Ser_UnknownElement);

                sdatOut = (SessionDataInfo)sdatSer.Deserialize(reader);
            }//end try
            catch (Exception xe)
            {
                Log.WriteException(xe);
            }//end catch
            finally
            {
                reader.Close();
            }//end finally
            return sdatOut;
        }//end LoadFromServer

        /// <summary>
        /// Intentionally empty: it only suppresses handling of unknown attributes.
        /// </summary>
        private static void Ser_UnknownAttribute(object sender, XmlAttributeEventArgs e)
        {
        }//end Ser_UnknownAttribute

        /// <summary>
        /// Intentionally empty: it only suppresses handling of unknown elements.
        /// </summary>
        private static void Ser_UnknownElement(object sender, XmlElementEventArgs e)
        {
        }//end Ser_UnknownElement

        /// <summary>
        /// Returns the participant ID that a single item is aimed at: the moderator for an
        /// AManagement response, or the receiver for a targeted Chat. Otherwise it returns null, as
        /// it always does for object lists. Data must be a non-null NordeDorObject, or this throws.
        /// </summary>
        public string GetToNodeInfo()
        {
            string strTo = null;
            if (!IsObjectList)
            {
                // A type check via MyType is what makes the cast to AManagement valid; the cast
                // assumes MyType agrees with the runtime class.
                if (((NordeDorObject)this.Data).MyType == NordeDorType.AnswerManagement)
                {
                    AnsType type = ((AManagement)this.Data).AnswerType;
                    if (type == AnsType.Response)
                        strTo = ((AManagement)this.Data).ModeratorID;
                }

                // Not an else branch: both checks run, but at most one type can match.
                if (((NordeDorObject)this.Data).MyType == NordeDorType.Chat)
                {
                    if (((NordeDor.ElviLio.Commands.Chat)this.Data).SendCode == SCode.Target)
                    {
                        strTo = ((NordeDor.ElviLio.Commands.Chat)this.Data).ReceiverID;
                    }
                }
            }//end if
            return strTo;
        }
	}
}
