namespace NordeDor.ElviLio.Monitor
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Xml;

    /// <summary>
    /// Ports the URL filter watches, as the server sends them inside PRT at attach: one element per
    /// port holding its number.
    /// </summary>
    [Serializable]
    public class URLFilterPortList : List<int>
    {
        public static URLFilterPortList Load(string xml)
        {
            URLFilterPortList list = new URLFilterPortList();
            if (string.IsNullOrEmpty(xml))
                return list;
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.ConformanceLevel = ConformanceLevel.Fragment;
            using (XmlReader reader = XmlReader.Create(new StringReader(xml), settings))
            {
                while (reader.Read())
                {
                    if (reader.NodeType == XmlNodeType.Text)
                        list.Add(Convert.ToInt32(reader.Value));
                }
            }
            return list;
        }
    }
}
