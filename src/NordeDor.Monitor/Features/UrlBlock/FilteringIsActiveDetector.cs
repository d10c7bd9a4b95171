using NordeDor.Common;

namespace NordeDor.Monitor.Features.UrlBlock
{
    public class FilteringIsActiveDetector
    {
        /// <summary>
        /// Deny is active even with an empty list, Allow only with at least one url, and None or
        /// any unknown urlFilter turns filtering off.
        /// </summary>
        public bool PlanIsActive(int urlFilter, URLWhiteList whiteList)
        {
            switch (urlFilter)
            {
                case (int)Definitions.URLFilter.Deny:
                    return true;
                case (int)Definitions.URLFilter.Allow:
                    // Check list count
                    return whiteList.urls.Count > 0;
                case (int)Definitions.URLFilter.None:
                default:
                    return false;
            }
        }
    }
}
