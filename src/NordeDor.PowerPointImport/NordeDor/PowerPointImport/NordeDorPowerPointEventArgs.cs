using System;

// "using"s for list and message support in C#.
using System.Collections.Generic;

namespace NordeDor.PowerPointImport{
     public class NordeDorPowerPointEventArgs : EventArgs{

        public  enum EventID
        {
            NONE,            
            ERROR ,         // Error message                                  
            PROGRESS_BAR_MAX,   
            PROGRESS_BAR_TICK,  
            STATUSUPDATE,      
            ASSEMBLY_LOAD_ERROR,
            }

        // Object contents
        private EventID m_EventID; // What is this message about?
        /// <summary>
        /// Starts empty so the parameterless constructor gives an empty Args list and EventType
        /// NONE.
        /// </summary>
        private List<object> m_EventArgs = new List<object>(); // arguments list, ex. "filename"

        // Constructor without parameters
        public NordeDorPowerPointEventArgs() { }

        // Constructor with Event id and argument list.
        public NordeDorPowerPointEventArgs(EventID eID, List<object> argsIn) {
            m_EventID = eID;
            // The list is stored as given, not copied, so later changes by the caller show through
            // Args; a null argsIn leaves Args null.
            m_EventArgs = argsIn;
            }

        public EventID EventType {
            get { return m_EventID; }
            }

        public List<object> Args {
            get { return m_EventArgs; }
            }       
     
        }   
    }
