using System.IO;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// Stores an object as XML in a file shared by all NordeDor programs, creating its folder.
    /// </summary>
    public class SecretWriter
    {
        public virtual void Write<T>(T value, string file)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            using (StreamWriter sw = new StreamWriter(file, false))
            {
                new XmlSerializer(typeof(T)).Serialize(sw, value);
            }
        }
    }
}
