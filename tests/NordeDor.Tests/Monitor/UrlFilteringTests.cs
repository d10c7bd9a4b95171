using System.Collections.Generic;
using System.Reflection;
using NordeDor.Common;
using NordeDor.Monitor;
using NordeDor.Monitor.Features.UrlBlock;
using WinOSServices.Applications;
using Xunit;

namespace NordeDor.Tests.Monitor
{
    public class UrlFilteringTests
    {
        /// <summary>
        /// No window is ever in front, so the browser state machine stays idle.
        /// </summary>
        private class NoForegroundWatcher : AppWatcher
        {
            protected override AppWindow GetVisibleApp() { return null; }
        }

        private static URLWhiteList Plan(params string[] urls)
        {
            URLWhiteList list = new URLWhiteList { urls = new List<UrlEntry>() };
            foreach (string url in urls)
                list.urls.Add(new UrlEntry { strUrlName = url });
            return list;
        }

        private static bool Blocked(UrlBlocker blocker, string url)
        {
            return (bool)typeof(UrlBlocker).GetMethod("ShouldBlock", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(blocker, new object[] { url });
        }

        [Fact]
        public void Plans_AllowOnlyListed_BlockListed_OrTurnOff()
        {
            UrlBlocker blocker = new UrlBlocker(new NoForegroundWatcher());
            UrlBlocker._SetInstanceForUnitTests(blocker);
            LegacyUrlController controller = new LegacyUrlController("test");
            try
            {
                controller.DoUrlFiltering((int)Definitions.URLFilter.Deny, Plan("*.example.org", "news.example.com"));
                Assert.False(Blocked(blocker, "http://www.example.org/lesson"));
                Assert.False(Blocked(blocker, "https://news.example.com/today"));
                Assert.True(Blocked(blocker, "http://games.example.net/"));

                controller.DoUrlFiltering((int)Definitions.URLFilter.Allow, Plan("games.example.net"));
                Assert.True(Blocked(blocker, "http://games.example.net/play"));
                Assert.False(Blocked(blocker, "http://www.example.org/lesson"));

                // An allow-all plan without exceptions is no plan: filtering stops.
                controller.DoUrlFiltering((int)Definitions.URLFilter.Allow, Plan());
                Assert.False(blocker.Blocking);
                Assert.False(Blocked(blocker, "http://games.example.net/play"));
            }
            finally
            {
                blocker.Clear();
            }
        }

        [Fact]
        public void UrlComparer_TellsSubdomainsOfCountryDomainsApart()
        {
            UrlComparer comparer = new UrlComparer();
            Assert.True(comparer.isEquivalent("http://news.example.co.uk/world", "news.example.co.uk"));
            Assert.False(comparer.isEquivalent("http://sport.example.co.uk/", "news.example.co.uk"));
        }
    }
}
