// Stand-in for the PowerPoint object model (Microsoft.Office.Interop.PowerPoint): the interfaces and
// enums the add-in (NordeDor.PowerPointAddin) and the importer (NordeDor.PowerPointImport) call. The host that implements them is PowerPointHost.cs.
namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using Microsoft.Office.Core;

    public delegate void EApplication_WindowSelectionChangeEventHandler(Selection Sel);
    public delegate void EApplication_PresentationOpenEventHandler(Presentation Pres);

    /// <summary>The running host. "new Application()" attaches to it, as with the real single-instance program.</summary>
    [ComImport, Guid("91493442-5A91-11CF-8700-00AA0060263B"), CoClass(typeof(ApplicationClass))]
    public interface Application
    {
        Presentations Presentations { get; }
        Presentation ActivePresentation { get; }
        DocumentWindow ActiveWindow { get; }
        CommandBars CommandBars { get; }
        int HWND { get; }
        string Version { get; }
        MsoTriState Visible { get; set; }
        void Quit();
        event EApplication_WindowSelectionChangeEventHandler WindowSelectionChange;
        event EApplication_PresentationOpenEventHandler PresentationOpen;
    }

    public interface Presentations : IEnumerable
    {
        int Count { get; }
        Presentation Open(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse, MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue);
    }

    public interface Presentation
    {
        Application Application { get; }
        string FullName { get; }
        string Name { get; }
        Slides Slides { get; }
        float SlideWidth { get; }
        float SlideHeight { get; }
        void Close();
    }

    public interface Slides : IEnumerable
    {
        int Count { get; }
        Slide this[int index] { get; }
    }

    public interface Slide
    {
        int SlideIndex { get; }
        Shapes Shapes { get; }
        TimeLine TimeLine { get; }
        void Export(string FileName, string FilterName, int ScaleWidth = 0, int ScaleHeight = 0);
    }

    public interface Shapes : IEnumerable
    {
        int Count { get; }
        Shape this[int index] { get; }
        Placeholders Placeholders { get; }
        Shape AddShape(MsoAutoShapeType Type, float Left, float Top, float Width, float Height);
        Shape AddPicture(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top, float Width = -1, float Height = -1);
        Shape AddPlaceholder(PpPlaceholderType Type, float Left = -1, float Top = -1, float Width = -1, float Height = -1);
    }

    public interface Placeholders : IEnumerable
    {
        int Count { get; }
        Shape this[int index] { get; }
    }

    public interface Shape
    {
        string Name { get; set; }
        int Id { get; }
        MsoShapeType Type { get; }
        float Left { get; set; }
        float Top { get; set; }
        float Width { get; set; }
        float Height { get; set; }
        Tags Tags { get; }
        MsoTriState HasTextFrame { get; }
        TextFrame TextFrame { get; }
        FillFormat Fill { get; }
        LineFormat Line { get; }
        MsoTriState LockAspectRatio { get; set; }
        PlaceholderFormat PlaceholderFormat { get; }
        void Export(string PathName, PpShapeFormat Filter, int ScaleWidth = 0, int ScaleHeight = 0, PpExportMode ExportMode = PpExportMode.ppRelativeToSlide);
        void ZOrder(MsoZOrderCmd ZOrderCmd);
        void Delete();
        void Select(MsoTriState Replace = MsoTriState.msoTrue);
    }

    public interface ShapeRange : IEnumerable
    {
        int Count { get; }
    }

    public interface PlaceholderFormat
    {
        PpPlaceholderType Type { get; }
        MsoShapeType ContainedType { get; }
    }

    public interface Tags
    {
        /// <summary>The value of a tag, or an empty string when it is not set.</summary>
        string this[string Name] { get; }
        int Count { get; }
        void Add(string Name, string Value);
    }

    public interface TextFrame
    {
        TextRange TextRange { get; }
        MsoTriState HasText { get; }
        MsoTriState WordWrap { get; set; }
        MsoVerticalAnchor VerticalAnchor { get; set; }
        PpAutoSize AutoSize { get; set; }
        float MarginLeft { get; set; }
        float MarginTop { get; set; }
        float MarginBottom { get; set; }
        Ruler Ruler { get; }
    }

    /// <summary>A run of paragraphs of a text frame. Paragraphs are separated by "\r" in Text.</summary>
    public interface TextRange
    {
        string Text { get; set; }
        Font Font { get; }
        ParagraphFormat ParagraphFormat { get; }
        int IndentLevel { get; set; }
        int Count { get; }
        float BoundHeight { get; }
        TextRange Paragraphs(int Start = -1, int Length = -1);
    }

    public interface Font
    {
        string Name { get; set; }
        float Size { get; set; }
        ColorFormat Color { get; }
        MsoTriState Bold { get; set; }
        MsoTriState Italic { get; set; }
        MsoTriState Underline { get; set; }
    }

    public interface ParagraphFormat
    {
        PpParagraphAlignment Alignment { get; set; }
    }

    public interface Ruler
    {
        RulerLevels Levels { get; }
    }

    public interface RulerLevels
    {
        RulerLevel this[int index] { get; }
    }

    public interface RulerLevel
    {
        float FirstMargin { get; set; }
        float LeftMargin { get; set; }
    }

    /// <summary>PowerPoint's own fill (not the Office art FillFormat of Font2).</summary>
    public interface FillFormat
    {
        float Transparency { get; set; }
    }

    public interface LineFormat
    {
        float Transparency { get; set; }
    }

    public interface DocumentWindow
    {
        Selection Selection { get; }
        View View { get; }
    }

    public interface View
    {
        /// <summary>The slide shown in the window.</summary>
        object Slide { get; set; }
    }

    public interface Selection
    {
        PpSelectionType Type { get; }
        ShapeRange ShapeRange { get; }
        void Unselect();
    }

    /// <summary>A slide design's master; no caller reads a member of it.</summary>
    public interface Master { }

    public interface TimeLine
    {
        Sequence MainSequence { get; }
    }

    public interface Sequence : IEnumerable
    {
        int Count { get; }
        Effect this[int index] { get; }
    }

    public interface Effect
    {
        Shape Shape { get; }
        MsoAnimEffect EffectType { get; }
        Timing Timing { get; }
        EffectInformation EffectInformation { get; }
        /// <summary>1-based paragraph the effect animates, or 0 when it animates the whole shape.</summary>
        int Paragraph { get; }
    }

    public interface Timing
    {
        MsoAnimTriggerType TriggerType { get; }
    }

    public interface EffectInformation
    {
        MsoAnimateByLevel BuildByLevelEffect { get; }
    }

    public enum PpSelectionType { ppSelectionNone = 0, ppSelectionSlides = 1, ppSelectionShapes = 2, ppSelectionText = 3 }
    public enum PpAutoSize { ppAutoSizeMixed = -2, ppAutoSizeNone = 0, ppAutoSizeShapeToFitText = 1 }
    public enum PpParagraphAlignment { ppAlignmentMixed = -2, ppAlignLeft = 1, ppAlignCenter = 2, ppAlignRight = 3, ppAlignJustify = 4 }
    public enum PpShapeFormat { ppShapeFormatGIF = 0, ppShapeFormatJPG = 1, ppShapeFormatPNG = 2, ppShapeFormatBMP = 3, ppShapeFormatWMF = 4, ppShapeFormatEMF = 5 }
    public enum PpExportMode { ppRelativeToSlide = 1, ppClipRelativeToSlide = 2, ppScaleToFit = 3, ppScaleXY = 4 }
    public enum PpBulletType { ppBulletMixed = -2, ppBulletNone = 0, ppBulletUnnumbered = 1, ppBulletNumbered = 2, ppBulletPicture = 3 }
    public enum PpNumberedBulletStyle { ppBulletStyleMixed = -2, ppBulletAlphaLCPeriod = 0, ppBulletAlphaUCPeriod = 1, ppBulletArabicParenRight = 2, ppBulletArabicPeriod = 3 }

    public enum PpPlaceholderType
    {
        ppPlaceholderMixed = -2, ppPlaceholderTitle = 1, ppPlaceholderBody = 2, ppPlaceholderCenterTitle = 3,
        ppPlaceholderSubtitle = 4, ppPlaceholderVerticalTitle = 5, ppPlaceholderVerticalBody = 6,
        ppPlaceholderObject = 7, ppPlaceholderChart = 8, ppPlaceholderTable = 12, ppPlaceholderSlideNumber = 13,
        ppPlaceholderFooter = 15, ppPlaceholderDate = 16, ppPlaceholderPicture = 18
    }

    public enum MsoAnimTriggerType
    {
        msoAnimTriggerMixed = -1, msoAnimTriggerNone = 0, msoAnimTriggerOnPageClick = 1,
        msoAnimTriggerWithPrevious = 2, msoAnimTriggerAfterPrevious = 3, msoAnimTriggerOnShapeClick = 4
    }

    public enum MsoAnimateByLevel
    {
        msoAnimateLevelMixed = -1, msoAnimateLevelNone = 0, msoAnimateTextByAllLevels = 1,
        msoAnimateTextByFirstLevel = 2, msoAnimateTextBySecondLevel = 3, msoAnimateTextByThirdLevel = 4,
        msoAnimateTextByFourthLevel = 5, msoAnimateTextByFifthLevel = 6, msoAnimateChartAllAtOnce = 7,
        msoAnimateDiagramAllAtOnce = 12
    }

    /// <summary>Entrance effects carry the number of their preset in a .pptx file (presetID of class "entr").</summary>
    public enum MsoAnimEffect
    {
        msoAnimEffectCustom = 0, msoAnimEffectAppear = 1, msoAnimEffectFly = 2, msoAnimEffectBlinds = 3,
        msoAnimEffectBox = 4, msoAnimEffectCheckerboard = 5, msoAnimEffectCircle = 6, msoAnimEffectCrawl = 7,
        msoAnimEffectDiamond = 8, msoAnimEffectDissolve = 9, msoAnimEffectFade = 10, msoAnimEffectFlashOnce = 11,
        msoAnimEffectPeek = 12, msoAnimEffectPlus = 13, msoAnimEffectRandomBars = 14, msoAnimEffectSpiral = 15,
        msoAnimEffectSplit = 16, msoAnimEffectStretch = 17, msoAnimEffectStrips = 18, msoAnimEffectSwivel = 19,
        msoAnimEffectWedge = 20, msoAnimEffectWheel = 21, msoAnimEffectWipe = 22, msoAnimEffectZoom = 23,
        msoAnimEffectRandomEffects = 24, msoAnimEffectBoomerang = 25, msoAnimEffectBounce = 26,
        msoAnimEffectColorReveal = 27, msoAnimEffectCredits = 28, msoAnimEffectEaseIn = 29, msoAnimEffectFloat = 30,
        msoAnimEffectGrowAndTurn = 31, msoAnimEffectLightSpeed = 34, msoAnimEffectPinwheel = 35,
        msoAnimEffectRiseUp = 37, msoAnimEffectSwish = 38, msoAnimEffectThinLine = 39, msoAnimEffectUnfold = 40,
        msoAnimEffectWhip = 41, msoAnimEffectAscend = 42, msoAnimEffectCenterRevolve = 43,
        msoAnimEffectFadedSwivel = 45, msoAnimEffectDescend = 47, msoAnimEffectSling = 48, msoAnimEffectSpinner = 49,
        msoAnimEffectStretchy = 50, msoAnimEffectZip = 51, msoAnimEffectArcUp = 52, msoAnimEffectFadedZoom = 53,
        msoAnimEffectGlide = 54, msoAnimEffectExpand = 55, msoAnimEffectFlip = 56, msoAnimEffectFold = 58,
        msoAnimEffectTransparency = 67, msoAnimEffectBlast = 69, msoAnimEffectDarken = 80,
        msoAnimEffectDesaturate = 81, msoAnimEffectFlashBulb = 82, msoAnimEffectFlicker = 83,
        msoAnimEffectGrowWithColor = 84, msoAnimEffectLighten = 85, msoAnimEffectShimmer = 86,
        msoAnimEffectTeeter = 87, msoAnimEffectVerticalGrow = 88, msoAnimEffectWave = 89
    }
}
