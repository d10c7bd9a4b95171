/*
 * Translates a filtering plan, made of a urlFilter code and a url list, into calls on the shared
 * UrlBlocker. An inactive plan clears the blocker; otherwise the list's url names are installed as
 * a block list or an allow list.
 */
using System.Collections.Generic;
using System.Linq;
using NordeDor.Common;
using NordeDor.Monitor.Features.UrlBlock;

namespace NordeDor.Monitor.Bridges
{
    public class LegacyUrlController
    {
        #region Private

        private string ClassName;
        private FilteringIsActiveDetector isActiveDetector = new FilteringIsActiveDetector();

        #endregion

        public LegacyUrlController(string nameForLogger)
        {
            ClassName = nameForLogger;
        }

        /// <summary>
        /// The active check runs first. Allow with an empty list counts as inactive and clears
        /// blocking, while Deny with an empty list goes on to Allow(empty), under which every
        /// non-empty url is blocked.
        /// </summary>
        public virtual void DoUrlFiltering(int urlFilter, URLWhiteList whiteList)
        {
            bool isActive = isActiveDetector.PlanIsActive(urlFilter, whiteList);

            if (!isActive)
            {
                Log.WriteFormatted(ClassName, "Turning off url filtering");
                UrlBlocker.Instance.Clear();
                return;
            }

            List<string> urls;

            // The Allow code sends the names to UrlBlocker.Block, so only matching urls get
            // blocked. The Deny code sends them to UrlBlocker.Allow, so only matching urls get
            // through.
            if (urlFilter == (int)Definitions.URLFilter.Allow)
            {
                Log.WriteFormatted(ClassName, "Blacklist (wait... what?");
                urls = whiteList.urls.Select(u => u.strUrlName).ToList<string>();
                UrlBlocker.Instance.Block(urls);
            }
            else
            {
                Log.WriteFormatted(ClassName, "Whitelist. time to block");
                urls = whiteList.urls.Select(u => u.strUrlName).ToList<string>();
                UrlBlocker.Instance.Allow(urls);
            }
        }
    }
}
