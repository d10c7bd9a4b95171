using System.Collections.Generic;
using System.Linq;
using DevComponents.DotNetBar;
using NordeDor.ElviLio.Controls.PowerPoint;
using Xunit;

namespace NordeDor.Tests.PollCreatorTests
{
    /// <summary>The slide's animation steps as the timeline pane lists them.</summary>
    public class AnimationTimelineTests
    {
        private static SubItemsCollection Steps(NordeDorAnimationTimeline timeline)
        {
            return timeline.Controls.OfType<ItemPanel>().Single().Items;
        }

        private static List<List<string>> TwoBuilds()
        {
            return new List<List<string>> { new List<string> { "Title", "Bullet <1>" }, new List<string> { "Chart" } };
        }

        [Fact]
        public void SetAnimationList_NumbersStepsAcrossBuilds_AndAClickSelectsOne()
        {
            using (NordeDorAnimationTimeline timeline = new NordeDorAnimationTimeline())
            {
                List<int> selected = new List<int>();
                timeline.AnimationSelected += index => selected.Add(index);
                timeline.SetAnimationList(TwoBuilds());
                timeline.SetAnimationList(TwoBuilds());

                SubItemsCollection steps = Steps(timeline);
                Assert.Equal(3, steps.Count);
                Assert.Equal("1<span padding=\"15,0,0,0\">Title</span>", steps[0].Text);
                Assert.Equal("2<span padding=\"15,0,0,0\">Bullet &lt;1&gt;</span>", steps[1].Text);
                Assert.StartsWith("3<span", steps[2].Text);
                Assert.False(steps[1].BeginGroup);
                Assert.True(steps[2].BeginGroup);

                steps[1].RaiseClick();
                steps[1].RaiseClick();
                Assert.Equal(new[] { 1 }, selected);
                Assert.True(((ButtonItem)steps[1]).Checked);
                Assert.False(((ButtonItem)steps[0]).Checked);
            }
        }

        [Fact]
        public void Click_InSessionOrOnNoAnimations_ClearsSelectionWithoutEvent()
        {
            using (NordeDorAnimationTimeline timeline = new NordeDorAnimationTimeline(true))
            {
                int events = 0;
                timeline.AnimationSelected += index => events++;
                timeline.SetAnimationList(TwoBuilds());
                timeline.SelectedIndex = 0;
                Steps(timeline)[2].RaiseClick();
                Assert.Equal(-1, timeline.SelectedIndex);

                timeline.InSession = false;
                timeline.SetAnimationList(new List<List<string>>());
                Assert.Equal("No animations", Steps(timeline)[0].Text);
                Steps(timeline)[0].RaiseClick();
                Assert.Equal(0, events);
                Assert.Equal(-1, timeline.SelectedIndex);
            }
        }
    }
}
