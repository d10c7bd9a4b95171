using System;
using System.Collections.Generic;

namespace NordeDor.Monitor.Features.AppBlock
{
    /// <summary>
    /// A named allow or block rule: bundles of apps (desktop programs and web sites).
    /// </summary>
    public class AppRule
    {
        public string Name { get; set; }
        public List<Bundle> Bundles { get; set; }
    }

    public class Bundle
    {
        public List<App> Applications { get; set; } = new List<App>();
    }

    /// <summary>
    /// One app of a rule: AppUUID identifies it across rules, InternalName is what blocking matches.
    /// </summary>
    public class App
    {
        public Guid AppUUID { get; set; }
        public string InternalName { get; set; }
        public AppOperatingSystem OperatingSystem { get; set; }
    }

    public class AppOperatingSystem
    {
        /// <summary>
        /// Compared in lower case with the OperatingSystemType values.
        /// </summary>
        public string Type { get; set; }
    }

    public static class OperatingSystemType
    {
        /// <summary>
        /// A web site: it goes to the plan's URL list instead of its application list.
        /// </summary>
        public const string WEB = "web";
    }

    /// <summary>
    /// One blocking plan made from the core, customer and teacher rules (Normalizer.normalize).
    /// </summary>
    public class NormalizedBlockingPlan
    {
        public string Name { get; set; }
        /// <summary>
        /// "whitelist" or "blacklist".
        /// </summary>
        public string AppRuleType { get; set; }
        public List<App> ApplicationList { get; set; }
        public List<App> UrlList { get; set; }
    }
}
