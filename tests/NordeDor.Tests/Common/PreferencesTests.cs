using NordeDor.Common;
using Xunit;

namespace NordeDor.Tests.Common
{
    public class PreferencesTests
    {
        [Fact]
        public void PreferencesWithPlansSerializeAndLoadBack()
        {
            UserPreferences prefs = new UserPreferences();
            prefs.AttentionMessage = "Look up";
            ProgramBlockPolicy plan = new ProgramBlockPolicy { policyName = "Tests", state = 2 };
            plan.exceptionList.programs.Add(new ProgramListing { progInternalName = "calc.exe", progTitle = "Calculator" });
            prefs.AppBlockPlans.Add(plan);
            UrlWhitelistPolicy urlPlan = new UrlWhitelistPolicy { policyName = "Research", state = 2 };
            urlPlan.exceptionList.urls.Add(new UrlEntry { strUrlName = "*.example.org" });
            prefs.UrlWhitelist.Add(urlPlan);

            UserPreferences loaded = UserPreferences.Load(prefs.Serialize());

            Assert.Equal("Look up", loaded.AttentionMessage);
            ProgramBlockPolicy loadedPlan = Assert.Single(loaded.AppBlockPlans);
            Assert.Equal("Tests", loadedPlan.NAME);
            Assert.Equal(2, loadedPlan.state);
            Assert.Equal("Calculator", ((ProgramListing)Assert.Single(loadedPlan.exceptionList.programs)).progTitle);
            Assert.Equal("*.example.org", Assert.Single(Assert.Single(loaded.UrlWhitelist).exceptionList.urls).strUrlName);
        }

        [Fact]
        public void ProgramsMatchByInternalNameIgnoringCase()
        {
            // ProgramBlocker finds a running program in the plan's list with IndexOf.
            ProgramList list = new ProgramList();
            list.programs.Add(new ProgramListing { progInternalName = "Chrome_Exe", progTitle = "Browser" });
            Assert.Equal(0, list.programs.IndexOf(new ProgramListing { InternalName = "chrome_exe", Title = "other title" }));
            Assert.Equal(-1, list.programs.IndexOf(new ProgramListing { InternalName = "firefox" }));
        }

        [Fact]
        public void ACopiedPlanKeepsItsOwnExceptionList()
        {
            // frmMonitor2 adds programs to a copy and sends it to one workstation only.
            ProgramBlockPolicy plan = new ProgramBlockPolicy { policyName = "P", state = 2, AdvanceGameDetection = true };
            plan.exceptionList.UseBlockModernApps = true;
            ProgramBlockPolicy copy = plan.Copy();
            copy.exceptionList.programs.Add(new ProgramListing { progInternalName = "netsh.exe" });

            Assert.Empty(plan.exceptionList.programs);
            Assert.True(copy.AdvanceGameDetection);
            Assert.True(copy.exceptionList.UseBlockModernApps);
            ProgramList sent = ProgramList.XmlDeserialize(ProgramList.XmlSerialize(copy.exceptionList));
            Assert.Equal("netsh.exe", sent.ProgramListString);
        }

        [Fact]
        public void StoredGroupsRoundTrip()
        {
            StoredGroups groups = new StoredGroups();
            groups.AddGroupList(new GroupList(new System.Collections.Generic.List<string> { "a", "b" }));
            groups.AddGroupList(new GroupList(new System.Collections.Generic.List<string> { "c" }));

            StoredGroups loaded = StoredGroups.Load(groups.Serialize());

            Assert.Equal(2, loaded.groupsList.Count);
            Assert.Equal(new[] { "a", "b" }, loaded.groupsList[0].userList);
            Assert.Empty(StoredGroups.Load("").groupsList);
        }
    }
}
