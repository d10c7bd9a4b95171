/*
 * Applies a URL filter setting to the shared UrlBlocker singleton. It asks
 * FilteringIsActiveDetector whether the plan is active, clears the blocker if not, and otherwise
 * passes the list's URL names to Block or Allow depending on urlFilter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NordeDor.Common;

namespace NordeDor.Monitor.Features.UrlBlock
{
    public class LegacyUrlController
    {
        /// <summary>
        /// Name passed to every log call from this instance.
        /// </summary>
        private string ClassName;
        private FilteringIsActiveDetector isActiveDetector = new FilteringIsActiveDetector();

        public LegacyUrlController(string nameForLogger)
        {
            this.ClassName = nameForLogger;
        }

        public virtual void DoUrlFiltering(int urlFilter, URLWhiteList whiteList)
        {
            bool planIsActive = isActiveDetector.PlanIsActive(urlFilter, whiteList);

            if (!planIsActive)
            {
                Log.WriteFormatted(ClassName, "Turning off url filtering");
                // Returns before reading the list, so whiteList.urls is not read when the plan is
                // inactive.
                UrlBlocker.Instance.Clear();
                return;
            }
            

            // Only Allow means a block list; every other urlFilter value is treated as an allow list.
            if (urlFilter == (int)Definitions.URLFilter.Allow)
            {
                /// blacklist means only block if it is on list
                Log.WriteFormatted(ClassName, "Blacklist (wait... what?");
                // Only each entry's strUrlName is passed on, keeping the order and duplicates of
                // whiteList.urls.
                List<String> blockMe = (from u in whiteList.urls select u.strUrlName).ToList();
                UrlBlocker.Instance.Block(blockMe);
            }
            else
            {
                /// WHITELIST
                Log.WriteFormatted(ClassName, "Whitelist. time to block");
                List<String> allowMeOnly = (from u in whiteList.urls select u.strUrlName).ToList();
                UrlBlocker.Instance.Allow(allowMeOnly);
            }
        }
    }
}
