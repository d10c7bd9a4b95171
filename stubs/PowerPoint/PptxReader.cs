// Stand-in for PowerPoint's file loader: turns one slide of a .pptx (through DocumentFormat.OpenXml)
// into the in-memory slide: shapes with position, placeholder kind and text, pictures with their
// bytes, and the main animation sequence of the slide's timing tree.
namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using DocumentFormat.OpenXml;
    using DocumentFormat.OpenXml.Packaging;
    using A = DocumentFormat.OpenXml.Drawing;
    using P = DocumentFormat.OpenXml.Presentation;
    using Microsoft.Office.Core;

    static class PptxReader
    {
        internal const float EmuPerPoint = 12700f;

        internal static SlideImpl ReadSlide(PresentationImpl pres, SlidePart part, int index)
        {
            var slide = new SlideImpl(pres, index);
            var ids = new Dictionary<uint, ShapeImpl>();
            foreach (var el in part.Slide.CommonSlideData.ShapeTree.Descendants().Where(e => e is P.Shape || e is P.Picture))
            {
                var shape = el is P.Picture ? ReadPicture(slide, part, (P.Picture)el) : ReadShape(slide, part, (P.Shape)el);
                slide.ShapeList.Add(shape);
                ids[(uint)shape.Id] = shape;
            }
            if (part.Slide.Timing != null) ReadTiming(slide, part.Slide.Timing, ids);
            return slide;
        }

        static ShapeImpl ReadShape(SlideImpl slide, SlidePart part, P.Shape sp)
        {
            var nv = sp.NonVisualShapeProperties;
            var ph = nv.ApplicationNonVisualDrawingProperties.GetFirstChild<P.PlaceholderShape>();
            var shape = new ShapeImpl(slide, nv.NonVisualShapeDrawingProperties.TextBox != null ? MsoShapeType.msoTextBox : MsoShapeType.msoAutoShape, nv.NonVisualDrawingProperties.Name);
            shape.Id = (int)nv.NonVisualDrawingProperties.Id.Value;
            if (ph != null) shape.Placeholder = PlaceholderType(ph);
            Place(shape, sp.ShapeProperties?.Transform2D ?? LayoutTransform(part, ph));
            shape.Text = new TextFrameImpl();
            if (sp.TextBody != null)
            {
                bool title = shape.Placeholder == PpPlaceholderType.ppPlaceholderTitle || shape.Placeholder == PpPlaceholderType.ppPlaceholderCenterTitle;
                shape.Text.Paras.Clear();
                foreach (var ap in sp.TextBody.Elements<A.Paragraph>()) shape.Text.Paras.Add(ReadParagraph(ap, title ? 44 : 18));
                if (shape.Text.Paras.Count == 0) shape.Text.Paras.Add(new Para());
            }
            return shape;
        }

        static Para ReadParagraph(A.Paragraph ap, float defaultSize)
        {
            var para = new Para();
            var ppr = ap.ParagraphProperties;
            if (ppr?.Level != null) para.IndentLevel = ppr.Level.Value + 1;
            if (ppr?.Alignment != null)
                para.Alignment = ppr.Alignment.Value == A.TextAlignmentTypeValues.Center ? PpParagraphAlignment.ppAlignCenter
                    : ppr.Alignment.Value == A.TextAlignmentTypeValues.Right ? PpParagraphAlignment.ppAlignRight
                    : ppr.Alignment.Value == A.TextAlignmentTypeValues.Justified ? PpParagraphAlignment.ppAlignJustify : PpParagraphAlignment.ppAlignLeft;
            foreach (var el in ap.ChildElements)
            {
                var rpr = el.GetFirstChild<A.RunProperties>();
                string text = el is A.Break ? "\v" : el.GetFirstChild<A.Text>()?.Text;
                if (text == null) continue;
                var run = new Run { Text = text, Size = defaultSize };
                if (rpr != null)
                {
                    if (rpr.FontSize != null) run.Size = rpr.FontSize.Value / 100f;
                    run.Bold = rpr.Bold?.Value ?? false;
                    run.Italic = rpr.Italic?.Value ?? false;
                    run.Underline = rpr.Underline != null && rpr.Underline.Value != A.TextUnderlineValues.None;
                    var font = rpr.GetFirstChild<A.LatinFont>()?.Typeface?.Value;
                    if (!string.IsNullOrEmpty(font) && !font.StartsWith("+")) run.FontName = font;
                    var rgb = rpr.GetFirstChild<A.SolidFill>()?.RgbColorModelHex?.Val?.Value;
                    if (rgb != null) { int v = Convert.ToInt32(rgb, 16); run.Rgb = (v >> 16) | (v & 0xFF00) | ((v & 0xFF) << 16); }
                }
                para.Runs.Add(run);
            }
            return para;
        }

        static ShapeImpl ReadPicture(SlideImpl slide, SlidePart part, P.Picture pic)
        {
            var nv = pic.NonVisualPictureProperties;
            var shape = new ShapeImpl(slide, MsoShapeType.msoPicture, nv.NonVisualDrawingProperties.Name);
            shape.Id = (int)nv.NonVisualDrawingProperties.Id.Value;
            var ph = nv.ApplicationNonVisualDrawingProperties?.GetFirstChild<P.PlaceholderShape>();
            if (ph != null) shape.Placeholder = PlaceholderType(ph);
            Place(shape, pic.ShapeProperties?.Transform2D ?? LayoutTransform(part, ph));
            var embed = pic.BlipFill?.Blip?.Embed?.Value;
            if (embed != null)
                using (var s = part.GetPartById(embed).GetStream())
                using (var ms = new MemoryStream()) { s.CopyTo(ms); shape.Picture = ms.ToArray(); }
            return shape;
        }

        static void Place(ShapeImpl shape, A.Transform2D xfrm)
        {
            if (xfrm?.Offset == null || xfrm.Extents == null) return;
            shape.Left = xfrm.Offset.X.Value / EmuPerPoint;
            shape.Top = xfrm.Offset.Y.Value / EmuPerPoint;
            shape.Width = xfrm.Extents.Cx.Value / EmuPerPoint;
            shape.Height = xfrm.Extents.Cy.Value / EmuPerPoint;
        }

        /// <summary>A placeholder without its own position takes the one of the matching placeholder on the slide layout.</summary>
        static A.Transform2D LayoutTransform(SlidePart part, P.PlaceholderShape ph)
        {
            var tree = ph == null ? null : part.SlideLayoutPart?.SlideLayout?.CommonSlideData?.ShapeTree;
            if (tree == null) return null;
            var match = tree.Elements<P.Shape>().FirstOrDefault(s =>
            {
                var lph = s.NonVisualShapeProperties.ApplicationNonVisualDrawingProperties.GetFirstChild<P.PlaceholderShape>();
                return lph != null && (ph.Index != null && lph.Index != null ? lph.Index.Value == ph.Index.Value : PlaceholderType(lph) == PlaceholderType(ph));
            });
            return match?.ShapeProperties?.Transform2D;
        }

        static PpPlaceholderType PlaceholderType(P.PlaceholderShape ph)
        {
            if (ph.Type == null) return PpPlaceholderType.ppPlaceholderObject;
            var t = ph.Type.Value;
            if (t == P.PlaceholderValues.Title) return PpPlaceholderType.ppPlaceholderTitle;
            if (t == P.PlaceholderValues.CenteredTitle) return PpPlaceholderType.ppPlaceholderCenterTitle;
            if (t == P.PlaceholderValues.SubTitle) return PpPlaceholderType.ppPlaceholderSubtitle;
            if (t == P.PlaceholderValues.Body) return PpPlaceholderType.ppPlaceholderBody;
            if (t == P.PlaceholderValues.Picture) return PpPlaceholderType.ppPlaceholderPicture;
            if (t == P.PlaceholderValues.Table) return PpPlaceholderType.ppPlaceholderTable;
            if (t == P.PlaceholderValues.Chart) return PpPlaceholderType.ppPlaceholderChart;
            if (t == P.PlaceholderValues.DateAndTime) return PpPlaceholderType.ppPlaceholderDate;
            if (t == P.PlaceholderValues.Footer) return PpPlaceholderType.ppPlaceholderFooter;
            if (t == P.PlaceholderValues.SlideNumber) return PpPlaceholderType.ppPlaceholderSlideNumber;
            return PpPlaceholderType.ppPlaceholderObject;
        }

        /// <summary>
        /// The main sequence is the p:seq of node type mainSeq; each effect is a p:cTn carrying a preset
        /// class, whose node type gives the trigger and whose p:spTgt names the shape and, through
        /// p:txEl/p:pRg, the paragraph. The build list (p:bldP) says whether text is built by paragraph level.
        /// </summary>
        static void ReadTiming(SlideImpl slide, P.Timing timing, Dictionary<uint, ShapeImpl> ids)
        {
            var main = timing.Descendants<P.CommonTimeNode>().FirstOrDefault(c => c.NodeType != null && c.NodeType.Value == P.TimeNodeValues.MainSequence);
            if (main == null) return;
            var builds = timing.BuildList?.Elements<P.BuildParagraph>().ToDictionary(b => b.ShapeId.Value, b => b) ?? new Dictionary<string, P.BuildParagraph>();
            foreach (var ctn in main.Descendants<P.CommonTimeNode>().Where(c => c.PresetClass != null))
            {
                var target = ctn.Descendants<P.ShapeTarget>().FirstOrDefault();
                ShapeImpl shape;
                if (target == null || !ids.TryGetValue(uint.Parse(target.ShapeId.Value), out shape)) continue;
                var effect = new EffectImpl { Shape = shape };
                var node = ctn.NodeType?.Value;
                effect.TriggerType = node == P.TimeNodeValues.WithEffect ? MsoAnimTriggerType.msoAnimTriggerWithPrevious
                    : node == P.TimeNodeValues.AfterEffect ? MsoAnimTriggerType.msoAnimTriggerAfterPrevious : MsoAnimTriggerType.msoAnimTriggerOnPageClick;
                int preset = ctn.PresetId?.Value ?? 0;
                effect.EffectType = ctn.PresetClass.Value == P.TimeNodePresetClassValues.Entrance && Enum.IsDefined(typeof(MsoAnimEffect), preset)
                    ? (MsoAnimEffect)preset : MsoAnimEffect.msoAnimEffectCustom;
                var range = target.GetFirstChild<P.TextElement>()?.GetFirstChild<P.ParagraphIndexRange>();
                effect.Paragraph = range != null ? (int)range.Start.Value + 1 : 0;
                P.BuildParagraph build;
                effect.BuildByLevelEffect = MsoAnimateByLevel.msoAnimateLevelNone;
                if (builds.TryGetValue(target.ShapeId.Value, out build) && build.Build != null && build.Build.Value == P.ParagraphBuildValues.Paragraph)
                    effect.BuildByLevelEffect = MsoAnimateByLevel.msoAnimateTextByFirstLevel + (int)Math.Min(5, Math.Max(1, build.BuildLevel?.Value ?? 1)) - 1;
                slide.Effects.Add(effect);
            }
        }
    }
}
