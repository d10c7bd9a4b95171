using System;
using System.Collections.Generic;
using System.Linq;
using NordeDor.Common;

namespace NordeDor.Monitor.Features.UrlBlock
{
    public class LegacyUrlController
    {
        private string ClassName;
        private FilteringIsActiveDetector isActiveDetector = new FilteringIsActiveDetector();

        public LegacyUrlController(string nameForLogger)
        {
            this.ClassName = nameForLogger;
        }

        public virtual void DoUrlFiltering(int flag, URLWhiteList uRLWhiteList)
        {
            bool planIsActive = isActiveDetector.PlanIsActive(flag, uRLWhiteList);

            // With no active plan every filter is cleared and nothing else runs, so a stale block
            // or allow list never outlives the class plan.
            if (!planIsActive)
            {
                Log.WriteFormatted(ClassName, "Turning off url filtering");
                UrlBlocker.Instance.Clear();
                return;
            }
            

            // Only flag 1 means a block list; every other flag value is treated as an allow list.
            if (flag == 1)
            {
                /// blacklist means only block if it is on list
                Log.WriteFormatted(ClassName, "Blacklist (wait... what?");
                List<String> blockMe = (from u in uRLWhiteList.urls select u.strUrlName).ToList();
                UrlBlocker.Instance.Block(blockMe);
            }
            else
            {
                /// WHITELIST
                Log.WriteFormatted(ClassName, "Whitelist. time to block");
                List<String> allowMeOnly = (from u in uRLWhiteList.urls select u.strUrlName).ToList();
                // Allow list: only these sites stay reachable and all others are blocked.
                UrlBlocker.Instance.Allow(allowMeOnly);
            }
        }
    }
}
