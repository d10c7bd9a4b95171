using System.IO;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// Reads an object that SecretWriter stored. A missing file throws FileNotFoundException.
    /// </summary>
    public class SecretReader
    {
        public virtual T Read<T>(string file)
        {
            using (FileStream fs = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read))
            using (System.Xml.XmlTextReader reader = new System.Xml.XmlTextReader(fs) { XmlResolver = null })
            {
                return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
            }
        }
    }
}
