using System;
using System.Collections.Generic;
using NordeDor.Monitor.Features.AppBlock;
using NordeDor.Monitor.Service.helpers;
using Xunit;

namespace NordeDor.Tests.Monitor
{
    public class NormalizerTests
    {
        private static App Desktop(string name, Guid id) { return new App { AppUUID = id, InternalName = name, OperatingSystem = new AppOperatingSystem { Type = "Windows" } }; }
        private static App Web(string name, Guid id) { return new App { AppUUID = id, InternalName = name, OperatingSystem = new AppOperatingSystem { Type = "WEB" } }; }
        private static AppRule Rule(string name, params App[] apps) { return new AppRule { Name = name, Bundles = new List<Bundle> { new Bundle { Applications = new List<App>(apps) } } }; }
        private static List<string> Names(List<App> apps) { return apps.ConvertAll(a => a.InternalName); }

        [Fact]
        public void Blacklist_NeverBlocksCoreOrCustomerAllowedApps()
        {
            Guid calc = Guid.NewGuid(), game = Guid.NewGuid(), word = Guid.NewGuid(), video = Guid.NewGuid();
            NormalizedBlockingPlan plan = Normalizer.normalize(
                Rule("core", Desktop("calc.exe", calc)),
                Rule("customer", Desktop("winword.exe", word)),
                null,
                Rule("no games", Desktop("game.exe", game), Desktop("calc.exe", calc), Desktop("winword.exe", word), Web("video.example.com", video), Desktop("game.exe", Guid.NewGuid())));

            Assert.Equal("no games", plan.Name);
            Assert.Equal("blacklist", plan.AppRuleType);
            Assert.Equal(new[] { "game.exe" }, Names(plan.ApplicationList));
            Assert.Equal(new[] { "video.example.com" }, Names(plan.UrlList));
        }

        [Fact]
        public void Whitelist_JoinsAllAllowListsAndSplitsWebSites()
        {
            NormalizedBlockingPlan plan = Normalizer.normalize(
                Rule("core", Desktop("nordedor.exe", Guid.NewGuid())),
                null,
                Rule("lesson", Desktop("excel.exe", Guid.NewGuid()), Web("wiki.example.org", Guid.NewGuid()), Desktop("NordeDor.exe", Guid.NewGuid()), Desktop("nordedor.exe", Guid.NewGuid())),
                Rule("ignored blacklist", Desktop("excel.exe", Guid.NewGuid())));

            Assert.Equal("lesson", plan.Name);
            Assert.Equal("whitelist", plan.AppRuleType);
            Assert.Equal(new[] { "nordedor.exe", "excel.exe", "NordeDor.exe" }, Names(plan.ApplicationList));
            Assert.Equal(new[] { "wiki.example.org" }, Names(plan.UrlList));
        }
    }
}
