// Stand-in for PowerPoint's text engine: a shape's text as paragraphs of formatted runs, measured
// with GDI+ so that BoundHeight and AutoSize behave like the real program's.
namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.Office.Core;

    class Run
    {
        public string Text = string.Empty, FontName = "Arial";
        public float Size = 18;
        public int Rgb;
        public bool Bold, Italic, Underline;
        public Run Clone(string text) { var r = (Run)MemberwiseClone(); r.Text = text; return r; }
    }

    class Para
    {
        public List<Run> Runs = new List<Run>();
        public int IndentLevel = 1;
        public PpParagraphAlignment Alignment = PpParagraphAlignment.ppAlignLeft;
        public string Text { get { return string.Concat(Runs.Select(r => r.Text)); } }
        public Run First { get { if (Runs.Count == 0) Runs.Add(new Run()); return Runs[0]; } }
    }

    class TextFrameImpl : TextFrame, Ruler, RulerLevels
    {
        internal readonly List<Para> Paras = new List<Para> { new Para() };
        internal ShapeImpl Owner;
        readonly RulerLevelImpl[] levels = Enumerable.Range(0, 5).Select(i => new RulerLevelImpl()).ToArray();
        public TextRange TextRange { get { return new TextRangeImpl(this, 0, Paras.Count); } }
        public MsoTriState HasText { get { return Paras.Any(p => p.Text.Length > 0) ? MsoTriState.msoTrue : MsoTriState.msoFalse; } }
        public MsoTriState WordWrap { get; set; } = MsoTriState.msoTrue;
        public MsoVerticalAnchor VerticalAnchor { get; set; } = MsoVerticalAnchor.msoAnchorTop;
        public PpAutoSize AutoSize { get; set; }
        public float MarginLeft { get; set; } = 7.2f;
        public float MarginRight { get; set; } = 7.2f;
        public float MarginTop { get; set; } = 3.6f;
        public float MarginBottom { get; set; } = 3.6f;
        public Ruler Ruler { get { return this; } }
        public RulerLevels Levels { get { return this; } }
        public RulerLevel this[int index] { get { return levels[index - 1]; } }

        /// <summary>Height in points of paragraphs [first, first+count) laid out in a shape of the given width.</summary>
        internal float TextHeight(float shapeWidth, int first = 0, int count = -1)
        {
            float width = WordWrap == MsoTriState.msoTrue ? Math.Max(1, shapeWidth - MarginLeft - MarginRight) : 100000;
            return Paras.Skip(first).Take(count < 0 ? Paras.Count : count)
                        .Sum(p => Renderer.Measure(p.Text.Length > 0 ? p.Text : " ", p.First, width - LevelIndent(p)).Height);
        }

        internal float LevelIndent(Para p) { return p.IndentLevel > 1 ? levels[p.IndentLevel - 1].LeftMargin : 0; }
    }

    class RulerLevelImpl : RulerLevel
    {
        public float FirstMargin { get; set; }
        public float LeftMargin { get; set; }
    }

    class TextRangeImpl : TextRange, ParagraphFormat
    {
        readonly TextFrameImpl frame;
        readonly int first, count;
        public TextRangeImpl(TextFrameImpl frame, int first, int count) { this.frame = frame; this.first = first; this.count = count; }
        IEnumerable<Para> Paras { get { return frame.Paras.Skip(first).Take(count); } }

        public string Text
        {
            get { return string.Join("\r", Paras.Select(p => p.Text)); }
            set
            {
                var template = Paras.FirstOrDefault() ?? frame.Paras.Last();
                var lines = (value ?? string.Empty).Replace("\r\n", "\r").Replace('\n', '\r').Split('\r');
                var news = lines.Select(l => new Para { IndentLevel = template.IndentLevel, Alignment = template.Alignment, Runs = { template.First.Clone(l) } });
                frame.Paras.RemoveRange(first, Math.Min(count, frame.Paras.Count - first));
                frame.Paras.InsertRange(first, news);
            }
        }

        public Font Font { get { return new FontImpl(Paras.SelectMany(p => p.Runs.Count > 0 ? p.Runs : new List<Run> { p.First }).ToList()); } }
        public ParagraphFormat ParagraphFormat { get { return this; } }
        public PpParagraphAlignment Alignment
        {
            get { return Paras.Select(p => p.Alignment).DefaultIfEmpty(PpParagraphAlignment.ppAlignLeft).First(); }
            set { foreach (var p in Paras) p.Alignment = value; }
        }
        public int IndentLevel
        {
            get { return Paras.Select(p => p.IndentLevel).DefaultIfEmpty(1).First(); }
            set { foreach (var p in Paras) p.IndentLevel = value; }
        }
        public int Count { get { return Paras.Count(); } }
        public float BoundHeight { get { return frame.TextHeight(frame.Owner != null ? frame.Owner.Width : 0, first, count); } }

        /// <summary>Start is 1-based within this range; -1 for Start means the first paragraph, -1 for Length all that follow.</summary>
        public TextRange Paragraphs(int Start = -1, int Length = -1)
        {
            int s = Start < 1 ? 0 : Math.Min(Start - 1, count);
            int n = Length < 0 ? count - s : Math.Min(Length, count - s);
            return new TextRangeImpl(frame, first + s, n);
        }
    }

    /// <summary>Reads the first run of the range; a set applies to every run in it.</summary>
    class FontImpl : Font, ColorFormat
    {
        readonly List<Run> runs;
        public FontImpl(List<Run> runs) { this.runs = runs; }
        Run First { get { return runs.FirstOrDefault() ?? new Run(); } }
        void Set(Action<Run> a) { runs.ForEach(a); }
        public string Name { get { return First.FontName; } set { Set(r => r.FontName = value); } }
        public float Size { get { return First.Size; } set { Set(r => r.Size = value); } }
        public ColorFormat Color { get { return this; } }
        public int RGB { get { return First.Rgb; } set { Set(r => r.Rgb = value); } }
        public float TintAndShade { get; set; }
        public MsoTriState Bold { get { return Tri(First.Bold); } set { Set(r => r.Bold = value == MsoTriState.msoTrue); } }
        public MsoTriState Italic { get { return Tri(First.Italic); } set { Set(r => r.Italic = value == MsoTriState.msoTrue); } }
        public MsoTriState Underline { get { return Tri(First.Underline); } set { Set(r => r.Underline = value == MsoTriState.msoTrue); } }
        static MsoTriState Tri(bool b) { return b ? MsoTriState.msoTrue : MsoTriState.msoFalse; }
    }
}
