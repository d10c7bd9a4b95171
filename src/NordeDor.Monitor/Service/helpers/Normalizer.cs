/*
 * Turns up to four app rules into a NormalizedBlockingPlan whose name, type and two application
 * lists all follow one blacklist-or-whitelist decision. In whitelist mode the applications of the
 * three whitelists are merged. In blacklist mode the blacklist's applications are kept unless the
 * core or customer whitelist holds one with the same AppUUID. Either way the result is split into
 * non-web apps and web entries, each deduplicated by InternalName. The bundle builders return a
 * two-slot list, apps first and urls second, and normalize depends on that order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using NordeDor.Monitor.Features.AppBlock;

namespace NordeDor.Monitor.Service.helpers
{
    public class Normalizer
    {


		public static NormalizedBlockingPlan normalize (AppRule                 coreWhitelist,
            AppRule                 customerWhitelist,
            AppRule                 whitelist,
            AppRule                 blacklist) {

			// Name and type use the same IsBlacklist test as normalizeBundles, so the plan's label
			// always matches how its lists were built.
			var   plan   = new NormalizedBlockingPlan {
				Name                 = normalizeName (whitelist, blacklist),
				AppRuleType          = normalizeType (whitelist, blacklist),
				ApplicationList      = new List<App>(),
				UrlList              = new List<App>()
			};

			List<List<App>> bundles  = normalizeBundles (coreWhitelist, 
                customerWhitelist, 
                whitelist, 
				blacklist);
			// Slot 0 always holds the non-web apps and slot 1 the web entries.
			plan.ApplicationList     = bundles [0];
			plan.UrlList             = bundles [1];

			return plan;
		}



		static string normalizeType (AppRule whitelist,
		    AppRule  blacklist) => IsBlacklist (whitelist, blacklist) ? "blacklist" : "whitelist";


		/// <summary>
		/// The whitelist wins: if both rules are set, or both are null, the plan is a whitelist.
		/// </summary>
		static bool IsBlacklist (AppRule whitelist, AppRule  blacklist) => whitelist == null && blacklist != null;



		static List<List<App>> normalizeBundles (AppRule                 coreWhitelist,
		    AppRule                 customerWhitelist,
		    AppRule                 whitelist,
		    AppRule                 blacklist) {

			var     apps             = new List<App>();
			var     urls             = new List<App>();
			var     bundleLists      = new List<List<App>> { apps, urls };

			if (IsBlacklist (whitelist, blacklist)) {
				bundleLists      = normalizeBundlesAsBlacklist (coreWhitelist, customerWhitelist, blacklist);
			}
			else {
				bundleLists      = normalizeBundlesAsWhitelist (coreWhitelist, customerWhitelist, whitelist, blacklist);
			}

			return bundleLists;
		}


		static List<List<App>> normalizeBundlesAsWhitelist (AppRule                 coreWhitelist,
		    AppRule                 customerWhitelist,
		    AppRule                 whitelist,
		    AppRule                 blacklist) {

			var   all                = new List<App> ();

			// Null rules and rules without bundles are skipped, and the blacklist plays no part in
			// this mode.
			foreach (AppRule rule in new List<AppRule>{
				coreWhitelist,
				customerWhitelist,
				whitelist
			}) {
				if (rule != null && rule.Bundles != null) {
					all.AddRange (rule.Bundles
						.SelectMany (b => b.Applications));
				}
			}

			// Each entry goes to exactly one list, chosen by comparing its lowercased
			// operating-system type with OperatingSystemType.WEB.
			var  apps                = all.Where (x => x.OperatingSystem.Type.ToLowerInvariant () != OperatingSystemType.WEB).ToList ();
			// The first occurrence survives, so the core, customer, whitelist order decides which
			// duplicate is kept.
			apps                     = distinctBy (apps, app => app.InternalName);

			var  urls                = all.Where (x => x.OperatingSystem.Type.ToLowerInvariant () == OperatingSystemType.WEB).ToList ();
			urls                     = distinctBy (urls, app => app.InternalName);

			return new List<List<App>> { apps, urls };
		}


		static List<List<App>> normalizeBundlesAsBlacklist (AppRule coreWhitelist,
		    AppRule customerWhitelist,
		    AppRule blacklist) {

			var   bundleLists       = new List<List<App>> ();

			if (blacklist != null && blacklist.Bundles != null) {
				var blackApps       = blacklist.Bundles.SelectMany (b => b.Applications).ToList ();

				foreach (AppRule rule in new List<AppRule> {
					coreWhitelist,
                    customerWhitelist
				}) {
					if (rule != null && rule.Bundles != null) {
						var allApps     = rule.Bundles.SelectMany (b => b.Applications).ToList ();
						// Exemption matches on AppUUID, while the later dedup uses InternalName.
						// For example, a blacklisted app with UUID 1 is dropped when the core
						// whitelist also lists UUID 1.
						blackApps       = blackApps.Where (blockApp => !allApps.Exists (allowApp => blockApp.AppUUID == allowApp.AppUUID)).ToList ();
					}
				}

				var   apps              = blackApps.Where (x => x.OperatingSystem.Type.ToLowerInvariant () != OperatingSystemType.WEB).ToList ();
				apps                    = distinctBy (apps, app => app.InternalName);

				var   urls              = blackApps.Where (x => x.OperatingSystem.Type.ToLowerInvariant () == OperatingSystemType.WEB).ToList ();
				urls                    = distinctBy (urls, app => app.InternalName);

				bundleLists.Add (apps);
				bundleLists.Add (urls);
			}
			else {
				// An empty or missing blacklist still gives two empty lists, which keeps the
				// two-slot shape.
				bundleLists.Add (new List<App> ());
				bundleLists.Add (new List<App> ());
			}

			return bundleLists;
		}


		static string normalizeName (AppRule whitelist,
		    AppRule blacklist) => IsBlacklist (whitelist, blacklist) ? blacklist.Name : whitelist != null ? whitelist.Name : "<not-named>";



		/// <summary>
		/// GroupBy orders groups by first key appearance and First takes the earliest member, so
		/// the original order is kept.
		/// </summary>
		static List<T> distinctBy<T, U> (List<T> list, Func<T, U> map) => list
				.GroupBy (map)
				.Select (g => g.First ())
				.ToList ();


	}
}
