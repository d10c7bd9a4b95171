using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace NordeDor.Common
{
    /// <summary>
    /// One work group: the ids (or names) of its members, each written as a U element.
    /// </summary>
    [Serializable]
    public class GroupList
    {
        public GroupList()
        {
            userList = new List<string>();
        }

        public GroupList(List<string> users)
        {
            userList = users ?? new List<string>();
        }

        [XmlElement(ElementName = "U")]
        public List<string> userList { get; set; }
    }
}
