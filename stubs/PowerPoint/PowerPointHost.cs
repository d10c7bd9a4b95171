// Stand-in for the PowerPoint program itself: a single running instance that opens .pptx files
// (read with DocumentFormat.OpenXml), keeps them in memory as slides, shapes, text and pictures,
// lets callers edit them, exports slides and shapes as pictures (Renderer.cs) and raises the
// window events an add-in listens to. Nothing is written back to the .pptx.
namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using Microsoft.Office.Core;
    using DocumentFormat.OpenXml.Packaging;
    using P = DocumentFormat.OpenXml.Presentation;

    /// <summary>The running program. Every instance attaches to the same state, as the real program is single-instance.</summary>
    public class ApplicationClass : Application
    {
        internal static readonly List<PresentationImpl> Open = new List<PresentationImpl>();
        internal static readonly WindowImpl Window = new WindowImpl();
        internal static readonly CommandBarsImpl Bars = new CommandBarsImpl();
        /// <summary>Handle of the host's main window; set by the program that hosts the object model.</summary>
        public static IntPtr MainWindowHandle { get; set; }
        static event EApplication_WindowSelectionChangeEventHandler selectionChange;
        static event EApplication_PresentationOpenEventHandler presentationOpen;

        public Presentations Presentations { get { return new PresentationsImpl(this); } }
        public Presentation ActivePresentation { get { lock (Open) return Open.LastOrDefault(p => p.WithWindow); } }
        public DocumentWindow ActiveWindow { get { return Window; } }
        public CommandBars CommandBars { get { return Bars; } }
        public int HWND { get { return MainWindowHandle.ToInt32(); } }
        public string Version { get { return "15.0"; } }
        public MsoTriState Visible { get; set; }
        public void Quit() { lock (Open) foreach (var p in Open.ToList()) p.Close(); }
        public event EApplication_WindowSelectionChangeEventHandler WindowSelectionChange { add { selectionChange += value; } remove { selectionChange -= value; } }
        public event EApplication_PresentationOpenEventHandler PresentationOpen { add { presentationOpen += value; } remove { presentationOpen -= value; } }

        internal static void RaiseSelectionChange() { selectionChange?.Invoke(Window.Selection); }
        internal static void RaisePresentationOpen(Presentation p) { presentationOpen?.Invoke(p); }
    }

    class PresentationsImpl : Presentations
    {
        readonly Application app;
        public PresentationsImpl(Application app) { this.app = app; }
        public int Count { get { lock (ApplicationClass.Open) return ApplicationClass.Open.Count; } }
        public IEnumerator GetEnumerator() { lock (ApplicationClass.Open) return ApplicationClass.Open.ToList().GetEnumerator(); }

        public Presentation Open(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse, MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue)
        {
            var pres = new PresentationImpl(app, Path.GetFullPath(FileName), WithWindow == MsoTriState.msoTrue);
            lock (ApplicationClass.Open) ApplicationClass.Open.Add(pres);
            if (pres.WithWindow)
            {
                ApplicationClass.Window.Show(pres.SlideList.FirstOrDefault());
                ApplicationClass.RaisePresentationOpen(pres);
            }
            return pres;
        }
    }

    class PresentationImpl : Presentation
    {
        internal readonly List<SlideImpl> SlideList = new List<SlideImpl>();
        internal readonly bool WithWindow;
        public PresentationImpl(Application app, string fileName, bool withWindow)
        {
            Application = app;
            FullName = fileName;
            WithWindow = withWindow;
            SlideWidth = 720; SlideHeight = 540;
            using (var doc = PresentationDocument.Open(fileName, false))
            {
                var part = doc.PresentationPart;
                var size = part.Presentation.SlideSize;
                if (size != null) { SlideWidth = size.Cx.Value / PptxReader.EmuPerPoint; SlideHeight = size.Cy.Value / PptxReader.EmuPerPoint; }
                foreach (P.SlideId id in part.Presentation.SlideIdList?.Elements<P.SlideId>() ?? Enumerable.Empty<P.SlideId>())
                    SlideList.Add(PptxReader.ReadSlide(this, (SlidePart)part.GetPartById(id.RelationshipId), SlideList.Count + 1));
            }
        }
        public Application Application { get; }
        public string FullName { get; }
        public string Name { get { return Path.GetFileName(FullName); } }
        public Slides Slides { get { return new SlidesImpl(SlideList); } }
        public float SlideWidth { get; }
        public float SlideHeight { get; }
        public void Close()
        {
            lock (ApplicationClass.Open) ApplicationClass.Open.Remove(this);
            if (ApplicationClass.Window.Current != null && SlideList.Contains(ApplicationClass.Window.Current)) ApplicationClass.Window.Show(null);
        }
    }

    class SlidesImpl : Slides
    {
        readonly List<SlideImpl> list;
        public SlidesImpl(List<SlideImpl> list) { this.list = list; }
        public int Count { get { return list.Count; } }
        public Slide this[int index] { get { return list[index - 1]; } }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    class SlideImpl : Slide
    {
        internal readonly List<ShapeImpl> ShapeList = new List<ShapeImpl>();
        internal readonly List<EffectImpl> Effects = new List<EffectImpl>();
        internal readonly PresentationImpl Presentation;
        public SlideImpl(PresentationImpl pres, int index) { Presentation = pres; SlideIndex = index; }
        public int SlideIndex { get; }
        public Shapes Shapes { get { return new ShapesImpl(this); } }
        public TimeLine TimeLine { get { return new TimeLineImpl(Effects); } }
        public void Export(string FileName, string FilterName, int ScaleWidth = 0, int ScaleHeight = 0)
        {
            int w = ScaleWidth > 0 ? ScaleWidth : (int)Presentation.SlideWidth, h = ScaleHeight > 0 ? ScaleHeight : (int)Presentation.SlideHeight;
            using (var bmp = Renderer.RenderSlide(this, w, h)) Renderer.Save(bmp, FileName, FilterName);
        }
    }

    class ShapesImpl : Shapes
    {
        readonly SlideImpl slide;
        public ShapesImpl(SlideImpl slide) { this.slide = slide; }
        public int Count { get { return slide.ShapeList.Count; } }
        public Shape this[int index] { get { return slide.ShapeList[index - 1]; } }
        public IEnumerator GetEnumerator() { return slide.ShapeList.ToList().GetEnumerator(); }
        public Placeholders Placeholders { get { return new PlaceholdersImpl(slide.ShapeList.Where(s => s.Placeholder != null).ToList()); } }

        public Shape AddShape(MsoAutoShapeType Type, float Left, float Top, float Width, float Height)
        {
            return Add(new ShapeImpl(slide, MsoShapeType.msoAutoShape, "Rectangle") { Left = Left, Top = Top, Width = Width, Height = Height, Text = new TextFrameImpl() });
        }

        public Shape AddPicture(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top, float Width = -1, float Height = -1)
        {
            var shape = new ShapeImpl(slide, MsoShapeType.msoPicture, "Picture") { Left = Left, Top = Top, Picture = File.ReadAllBytes(FileName) };
            using (var img = Renderer.LoadImage(shape.Picture))
            {
                shape.Width = Width >= 0 ? Width : img.Width;
                shape.Height = Height >= 0 ? Height : img.Height;
            }
            return Add(shape);
        }

        public Shape AddPlaceholder(PpPlaceholderType Type, float Left = -1, float Top = -1, float Width = -1, float Height = -1)
        {
            return Add(new ShapeImpl(slide, MsoShapeType.msoPlaceholder, "Placeholder") { Placeholder = Type, Left = Left, Top = Top, Width = Width, Height = Height, Text = new TextFrameImpl() });
        }

        Shape Add(ShapeImpl shape)
        {
            shape.Id = slide.ShapeList.Select(s => s.Id).DefaultIfEmpty(0).Max() + 1;
            shape.Name = shape.Name + " " + shape.Id;
            slide.ShapeList.Add(shape);
            return shape;
        }
    }

    class PlaceholdersImpl : Placeholders
    {
        readonly List<ShapeImpl> list;
        public PlaceholdersImpl(List<ShapeImpl> list) { this.list = list; }
        public int Count { get { return list.Count; } }
        public Shape this[int index] { get { return list[index - 1]; } }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    class ShapeImpl : Shape, PlaceholderFormat, FillFormat, LineFormat
    {
        readonly SlideImpl slide;
        float height;
        internal TextFrameImpl Text;
        internal byte[] Picture;
        internal PpPlaceholderType? Placeholder;
        internal bool Deleted;
        readonly Dictionary<string, string> tags = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public ShapeImpl(SlideImpl slide, MsoShapeType type, string name) { this.slide = slide; kind = type; Name = name; }
        readonly MsoShapeType kind;
        public string Name { get; set; }
        public int Id { get; internal set; }
        public MsoShapeType Type { get { return Placeholder != null ? MsoShapeType.msoPlaceholder : kind; } }
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; }
        /// <summary>With AutoSize on, the height follows the text.</summary>
        public float Height
        {
            get { return Text != null && Text.AutoSize == PpAutoSize.ppAutoSizeShapeToFitText ? Text.TextHeight(Width) + Text.MarginTop + Text.MarginBottom : height; }
            set { height = value; }
        }
        public Tags Tags { get { return new TagsImpl(tags); } }
        public MsoTriState HasTextFrame { get { return Text != null ? MsoTriState.msoTrue : MsoTriState.msoFalse; } }
        public TextFrame TextFrame { get { if (Text == null) throw new InvalidOperationException("This shape has no text frame."); Text.Owner = this; return Text; } }
        public FillFormat Fill { get { return this; } }
        public LineFormat Line { get { return this; } }
        float FillFormat.Transparency { get; set; }
        float LineFormat.Transparency { get; set; }
        public MsoTriState LockAspectRatio { get; set; }
        public PlaceholderFormat PlaceholderFormat { get { if (Placeholder == null) throw new InvalidOperationException("This shape is not a placeholder."); return this; } }
        PpPlaceholderType PlaceholderFormat.Type { get { return Placeholder.Value; } }
        MsoShapeType PlaceholderFormat.ContainedType { get { return Picture != null ? MsoShapeType.msoPicture : MsoShapeType.msoAutoShape; } }

        public void Export(string PathName, PpShapeFormat Filter, int ScaleWidth = 0, int ScaleHeight = 0, PpExportMode ExportMode = PpExportMode.ppRelativeToSlide)
        {
            using (var bmp = Renderer.RenderShape(this, ScaleWidth > 0 ? ScaleWidth : (int)Math.Ceiling(Width), ScaleHeight > 0 ? ScaleHeight : (int)Math.Ceiling(Height)))
                Renderer.Save(bmp, PathName, Filter.ToString().Substring("ppShapeFormat".Length));
        }

        public void ZOrder(MsoZOrderCmd ZOrderCmd)
        {
            var list = slide.ShapeList;
            int i = list.IndexOf(this);
            int to = ZOrderCmd == MsoZOrderCmd.msoBringToFront ? list.Count - 1 : ZOrderCmd == MsoZOrderCmd.msoSendToBack ? 0
                   : ZOrderCmd == MsoZOrderCmd.msoBringForward ? Math.Min(i + 1, list.Count - 1) : Math.Max(i - 1, 0);
            list.RemoveAt(i);
            list.Insert(to, this);
        }

        public void Delete()
        {
            if (Deleted) throw new System.Runtime.InteropServices.COMException("Shape (unknown member) : Object does not exist.");
            Deleted = true;
            slide.ShapeList.Remove(this);
            ApplicationClass.Window.Forget(this);
        }

        public void Select(MsoTriState Replace = MsoTriState.msoTrue) { ApplicationClass.Window.Select(this, Replace == MsoTriState.msoTrue); }
    }

    class TagsImpl : Tags
    {
        readonly Dictionary<string, string> tags;
        public TagsImpl(Dictionary<string, string> tags) { this.tags = tags; }
        public string this[string Name] { get { string v; return tags.TryGetValue(Name, out v) ? v : string.Empty; } }
        public int Count { get { return tags.Count; } }
        public void Add(string Name, string Value) { tags[Name] = Value; }
    }

    class ShapeRangeImpl : ShapeRange
    {
        readonly List<ShapeImpl> list;
        public ShapeRangeImpl(List<ShapeImpl> list) { this.list = list; }
        public int Count { get { return list.Count; } }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
    }

    /// <summary>The document window: the slide on view and the selected shapes.</summary>
    class WindowImpl : DocumentWindow, View, Selection
    {
        readonly List<ShapeImpl> selected = new List<ShapeImpl>();
        internal SlideImpl Current;
        public Selection Selection { get { return this; } }
        public View View { get { return this; } }
        object View.Slide { get { return Current; } set { Show((SlideImpl)value); } }
        public PpSelectionType Type { get { return selected.Count > 0 ? PpSelectionType.ppSelectionShapes : Current != null ? PpSelectionType.ppSelectionSlides : PpSelectionType.ppSelectionNone; } }
        public ShapeRange ShapeRange { get { return new ShapeRangeImpl(selected.ToList()); } }
        public void Unselect() { selected.Clear(); ApplicationClass.RaiseSelectionChange(); }
        internal void Show(SlideImpl slide) { Current = slide; selected.Clear(); }
        internal void Select(ShapeImpl shape, bool replace)
        {
            if (replace) selected.Clear();
            if (!selected.Contains(shape)) selected.Add(shape);
            ApplicationClass.RaiseSelectionChange();
        }
        internal void Forget(ShapeImpl shape) { selected.Remove(shape); }
    }

    class CommandBarsImpl : CommandBars
    {
        public bool AdaptiveMenus { get; set; }
        public event _CommandBarsEvents_OnUpdateEventHandler OnUpdate;
        internal void Update() { OnUpdate?.Invoke(); }
    }

    class TimeLineImpl : TimeLine, Sequence
    {
        readonly List<EffectImpl> effects;
        public TimeLineImpl(List<EffectImpl> effects) { this.effects = effects; }
        public Sequence MainSequence { get { return this; } }
        public int Count { get { return effects.Count; } }
        public Effect this[int index] { get { return effects[index - 1]; } }
        public IEnumerator GetEnumerator() { return effects.GetEnumerator(); }
    }

    class EffectImpl : Effect, Timing, EffectInformation
    {
        public Shape Shape { get; set; }
        public MsoAnimEffect EffectType { get; set; }
        public MsoAnimTriggerType TriggerType { get; set; }
        public MsoAnimateByLevel BuildByLevelEffect { get; set; }
        public int Paragraph { get; set; }
        public Timing Timing { get { return this; } }
        public EffectInformation EffectInformation { get { return this; } }
    }
}
