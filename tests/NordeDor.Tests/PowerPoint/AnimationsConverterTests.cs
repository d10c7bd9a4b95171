using System;
using System.Linq;
using Microsoft.Office.Interop.PowerPoint;
using NordeDor.ElviLio.Enums;
using NordeDor.PowerPointImport;
using Xunit;

namespace NordeDor.Tests.PowerPoint
{
    public class AnimationsConverterTests
    {
        static NordeDorAnimationTextEffect Paragraph(Guid shape, int paragraph, int count, MsoAnimTriggerType trigger)
        {
            return new NordeDorAnimationTextEffect(paragraph, count, shape, MsoAnimEffect.msoAnimEffectFade, trigger,
                MsoAnimateByLevel.msoAnimateTextByFirstLevel, 1) { DisplayXaml = "<FlowDocument/>" };
        }

        [Fact]
        public void ParagraphByParagraphClicksBecomeOneOnClickStepPerParagraph()
        {
            Guid shape = Guid.NewGuid();
            var timeline = new NordeDorIntermediateAnimationTimeLine();
            for (int p = 1; p <= 3; p++) timeline.MainSequence.Add(Paragraph(shape, p, 3, MsoAnimTriggerType.msoAnimTriggerOnPageClick));

            var animations = AnimationsConverter.ConvertToNativeNordeDorAnimationEffects(ref timeline);

            Assert.Equal(new[] { 0, 1, 2 }, animations.Select(a => a.Paragraph));
            Assert.All(animations, a => Assert.Equal(AnimationType.ONCLICK, a.AnimationType));
            Assert.All(animations, a => Assert.Equal(shape, a.ObjectID));
        }

        [Fact]
        public void TextShownAllAtOnceBecomesOneOnActionStep()
        {
            Guid shape = Guid.NewGuid();
            var timeline = new NordeDorIntermediateAnimationTimeLine();
            timeline.MainSequence.Add(Paragraph(shape, 1, 3, MsoAnimTriggerType.msoAnimTriggerOnPageClick));
            timeline.MainSequence.Add(Paragraph(shape, 2, 3, MsoAnimTriggerType.msoAnimTriggerWithPrevious));
            timeline.MainSequence.Add(Paragraph(shape, 3, 3, MsoAnimTriggerType.msoAnimTriggerWithPrevious));

            var animation = AnimationsConverter.ConvertToNativeNordeDorAnimationEffects(ref timeline).Single();

            Assert.Equal(AnimationType.ONACTION, animation.AnimationType);
        }
    }
}
