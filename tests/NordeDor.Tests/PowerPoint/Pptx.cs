using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using A = DocumentFormat.OpenXml.Drawing;
using P = DocumentFormat.OpenXml.Presentation;

namespace NordeDor.Tests.PowerPoint
{
    /// <summary>Writes a two-slide deck: a title slide, and a slide with a title and a picture that appears on click.</summary>
    static class Pptx
    {
        const long Emu = 12700;

        public static string Make(string folder, string title, string caption)
        {
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, "deck.pptx");
            using (var doc = PresentationDocument.Create(path, PresentationDocumentType.Presentation))
            {
                var part = doc.AddPresentationPart();
                part.Presentation = new P.Presentation(new P.SlideIdList(), new P.SlideSize { Cx = (int)(720 * Emu), Cy = (int)(540 * Emu) });
                AddSlide(part, 256, TextShape(2, title, 60, 200, 600, 80));
                var slide = AddSlide(part, 257, TextShape(2, caption, 60, 30, 600, 60));
                var image = slide.AddImagePart(ImagePartType.Png);
                using (var bmp = new Bitmap(40, 30)) using (var ms = new MemoryStream())
                {
                    using (var g = Graphics.FromImage(bmp)) g.Clear(Color.Red);
                    bmp.Save(ms, ImageFormat.Png);
                    ms.Position = 0;
                    image.FeedData(ms);
                }
                slide.Slide.CommonSlideData.ShapeTree.Append(new P.Picture(
                    new P.NonVisualPictureProperties(new P.NonVisualDrawingProperties { Id = 3, Name = "Picture 3" }, new P.NonVisualPictureDrawingProperties(), new P.ApplicationNonVisualDrawingProperties()),
                    new P.BlipFill(new A.Blip { Embed = slide.GetIdOfPart(image) }, new A.Stretch(new A.FillRectangle())),
                    new P.ShapeProperties(Xfrm(200, 150, 320, 240))));
                var effect = new P.CommonTimeNode(new P.ChildTimeNodeList(new P.SetBehavior(new P.CommonBehavior(new P.TargetElement(new P.ShapeTarget { ShapeId = "3" })))))
                    { Id = 4, PresetId = 10, PresetClass = P.TimeNodePresetClassValues.Entrance, NodeType = P.TimeNodeValues.ClickEffect };
                var main = new P.CommonTimeNode(new P.ChildTimeNodeList(new P.ParallelTimeNode(effect))) { Id = 2, NodeType = P.TimeNodeValues.MainSequence };
                var root = new P.CommonTimeNode(new P.ChildTimeNodeList(new P.SequenceTimeNode(main))) { Id = 1 };
                slide.Slide.Append(new P.Timing(new P.TimeNodeList(new P.ParallelTimeNode(root))));
            }
            return path;
        }

        static SlidePart AddSlide(PresentationPart part, uint id, P.Shape shape)
        {
            var slide = part.AddNewPart<SlidePart>();
            slide.Slide = new P.Slide(new P.CommonSlideData(new P.ShapeTree(new P.NonVisualGroupShapeProperties(new P.NonVisualDrawingProperties { Id = 1, Name = "" },
                new P.NonVisualGroupShapeDrawingProperties(), new P.ApplicationNonVisualDrawingProperties()), new P.GroupShapeProperties(), shape)));
            part.Presentation.SlideIdList.Append(new P.SlideId { Id = id, RelationshipId = part.GetIdOfPart(slide) });
            return slide;
        }

        static P.Shape TextShape(uint id, string text, int x, int y, int w, int h)
        {
            return new P.Shape(
                new P.NonVisualShapeProperties(new P.NonVisualDrawingProperties { Id = id, Name = "Title " + id }, new P.NonVisualShapeDrawingProperties(),
                    new P.ApplicationNonVisualDrawingProperties(new P.PlaceholderShape { Type = P.PlaceholderValues.Title })),
                new P.ShapeProperties(Xfrm(x, y, w, h)),
                new P.TextBody(new A.BodyProperties(), new A.Paragraph(new A.Run(new A.RunProperties { FontSize = 3200 }, new A.Text(text)))));
        }

        static A.Transform2D Xfrm(int x, int y, int w, int h)
        {
            return new A.Transform2D(new A.Offset { X = x * Emu, Y = y * Emu }, new A.Extents { Cx = w * Emu, Cy = h * Emu });
        }
    }
}
