using static NordeDor.ElviLio.Controls.NordeDorMonitorWksStatus;
using System.Collections.Generic;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Index lookups over a list of workstations; each search returns the first matching index, or
    /// -1 when nothing matches.
    /// </summary>
    public static class WksListExtensions
    {
        #region Extensions for List<WksStatus>

        /// <summary>
        /// Search for a Wks based on the Id
        /// </summary>
        /// <param name="list">The list of Wks on which we would like to perform the search</param>
        /// <param name="WksStatus">The Wks on which we arte using to seaarch with</param>
        public static int FindByIdOrName(this List<WksStatus> list, WksStatus WksStatus)
        {
            // No predicate, so a matching WksUserID alone is enough for any workstation type;
            // names are not compared.
            return FindByIdOrName(list, WksStatus, null, false);
        }

        /// <summary>
        /// Search for a Wks based on the Wks Id or Wks Name.  If adhoc, it also searches using the username
        /// </summary>
        /// <param name="list">The Wks for which we would like to revise</param>
        public static int FindByIdOrWksName_And_AdhocsByName(this List<WksStatus> list, WksStatus WksStatus)
        {
            // Name match is on, and the user id only counts when the list entry is adhoc.
            return FindByIdOrName(list, WksStatus, IsAdhoc, true);
        }

        private static bool IsAdhoc(WksStatus wk)
        {
            return wk.WksType == WORKSTATIONTYPE.ADHOC;
        }

        /// <summary>
        /// Search for a Wks 
        /// </summary>
        /// <param name="list">The list of Wks on which we would like to perform the search</param>
        /// <param name="baseWk">The Wks on which we are using to search with</param>
        /// <param name="UseName">Function that determines whether or not to use a name as part of the criteria for a match.
        /// This is for example useful for an adhoc wks.</param>
        /// <param name="UseWksName">search based on the WksName</param>
        /// <returns></returns>
        private static int FindByIdOrName(this List<WksStatus> list, WksStatus baseWk, System.Predicate<WksStatus> UseName, bool UseWksName)
        {
            // Linear scan in list order, so with duplicates the earliest match wins.
            for (int x = 0; x < list.Count; x++)
            {
                WksStatus wk = list[x];
                // An empty Guid on the search item never matches by id, so two items that both
                // lack an id are not treated as equal. An empty WksName or WksUserID is skipped the same way.
                if ((baseWk.UniqueID != System.Guid.Empty && wk.UniqueID == baseWk.UniqueID)
                    || (UseWksName && !string.IsNullOrEmpty(baseWk.WksName) && (wk.WksName == baseWk.WksName))
                    || ((UseName == null || UseName(wk)) && !string.IsNullOrEmpty(baseWk.WksUserID) && (baseWk.WksUserID == wk.WksUserID)))
                {
                    return x;
                }
            }
            return -1;
        }

        /// <summary>
        /// Search for a Wks based on the UniqueWksID
        /// </summary>
        /// <param name="list">The list of Wks on which we would like to perform the search</param>
        /// <param name="WksStatus">The Wks on which we arte using to seaarch with</param>
        public static int Find(this List<WksStatus> list, WksStatus obj)
        {
            // Unlike FindByIdOrName, an empty UniqueID is compared as is, so it matches the first
            // entry whose id is also empty.
            for (int x = 0; x < list.Count; x++)
            {
                if (obj.UniqueID == list[x].UniqueID)
                {
                    return x;
                }
            }
            return -1;
        }

        #endregion
    }
}
