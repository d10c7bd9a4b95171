/*
 * Keeps one BrowserState record per browser window, keyed by BrowserId, so UrlBlocker can carry
 * blocking progress and timestamps from one visibility event to the next.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace NordeDor.Monitor.Features.UrlBlock
{
    public class BrowserState
    {
        public string BrowserId { get; set; }
        public string Url { get; set; }
        public BlockingState State { get; set; }
        public DateTime LastTypingCheckUtc { get; set; }
        public string LastText { get; set; }
        public DateTime TitleCheckUtc { get; set; }
        public string BrowserType { get; set; }
    }

    public class BrowserStateManager
    {
        /// <summary>
        /// The dictionary passed to the second constructor is stored by reference, so the caller
        /// and this manager share the same object.
        /// </summary>
        private Dictionary<string, BrowserState> _browserStates;

        public BrowserStateManager() : this(new Dictionary<string, BrowserState>()) { }

        public BrowserStateManager(Dictionary<string,BrowserState> bStates)
        {
            _browserStates = bStates;
        }

        /// <summary>
        /// Replaces any record with the same BrowserId, so the last stored state wins.
        /// </summary>
        public virtual void AddOrUpdate(BrowserState state)
        {
            _browserStates[state.BrowserId] = state;
        }

        public virtual void Remove(string browserId)
        {
            _browserStates.Remove(browserId);
        }

        /// <summary>
        /// An unknown id gives null, which UrlBlocker treats as a browser in the NEW state.
        /// </summary>
        public virtual BrowserState Get(string browserId)
        {
            BrowserState state = null;

            if (_browserStates.ContainsKey(browserId))
                state = _browserStates[browserId];

            return state;
        }

        /// <summary>
        /// True when any stored record of the given browser type is in TITLE_WAIT. An exception
        /// during the search is swallowed and reported as false.
        /// </summary>
        public virtual bool BrowserInTitleWait(string browserType)
        {
            BrowserState browserState = null;
            try
            {
                browserState = _browserStates.Values.Where<BrowserState>(s => (s.BrowserType == browserType && s.State == BlockingState.TITLE_WAIT)).FirstOrDefault();
            }
            catch
            {
                browserState = null;
            }
            return browserState != null;
        }
    }
}
