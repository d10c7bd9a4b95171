using NordeDor.Common;
using System.Xml.Serialization;

namespace NordeDor.ElviLio.Commands
{
    /// <summary>
    /// A command carrying the default name for a new notebook.
    /// </summary>
    [XmlRoot(ElementName = "DNN")]
    public class DefaultNotebookName : CommandsObject
    {
        /// <summary>
        /// Starts empty rather than null, so NAME is written even when no name was given.
        /// </summary>
        private string m_DefaultName = string.Empty;

        /// <summary>
        /// 
        /// Constructor Gives Us:
        ///     (MyType = NordeDorType.DefaultNotebookName;)
        /// 
        /// </summary>
        public DefaultNotebookName()
        {
            MyType = NordeDorType.DefaultNotebookName;
        }

        /// <summary>
        /// 
        /// Constructor Gives Us:
        ///     (MyType = NordeDorType.DefaultNotebookName;)
        /// 
        /// </summary>
        /// <param name="theDefaultName"></param>
        public DefaultNotebookName(string theDefaultName)
        {
            // Passing null here leaves NAME out of the XML, and a reader then gets the empty
            // default.
            m_DefaultName = theDefaultName;
            MyType = NordeDorType.DefaultNotebookName;
        }

        /// <summary>
        /// 
        /// Gives us access to the default name value.
        /// 
        /// ex.   DNN MyNotebook
        ///     ( <DNN NAME = "MyNotebook" /> )
        /// 
        /// ex.   DNN
        ///     ( <DNN NAME = "" /> )
        /// 
        /// </summary>
        [XmlAttribute(AttributeName = "NAME")]
        public string DefaultName
        {
            get { return m_DefaultName; }
            set { m_DefaultName = value; }
        }

        /// <summary>
        /// 
        /// Function required due to how the Serializer works.
        /// Serializer does not know about inherited types, so create a new item and
        /// send it back. 
        /// 
        /// </summary>
        /// <returns></returns>
        public override CommandsObject Copy()
        {
            // A shallow clone. The string is shared, which does no harm because strings are
            // immutable.
            return (DefaultNotebookName)this.MemberwiseClone();
        }
    }
}
