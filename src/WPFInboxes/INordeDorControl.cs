/*
 * Defines shared contracts for the canvas controls: a bit-flag set of search options, interfaces
 * for animated controls, for controls that can take or pass on hit tests and stylus clicks, and
 * for removable, selectable canvas objects, plus the tool enum whose stored integer values are
 * fixed.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Input;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.Enums;
using System.Windows.Controls;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Options combine as bits, so MatchCase | MatchWholeWord is 3; WPFInbox.highlightFoundText
    /// tests each bit separately with HasFlag.
    /// </summary>
    [Flags]
    public enum FindOptions
    {
        None = 0,
        MatchCase = 1,
        MatchWholeWord = 2,
    }
    public interface IAnimatable
    {
        bool HasAnimation { get; }
        List<Animation> AnimationList { get; set; }
        int AnimationIndex { get; set; }
        Guid UniqueID { get; set; }
    }
    public interface IBypassable
    {
        bool DoNotBypass { get; set; }
        bool StealHitTest(InputEventArgs e);
        void DoPreviewStylusClick(StylusEventArgs e);
        bool Covered { get; set; }
    }
    /// <summary>
    /// UserType takes ObjectUserType values, which WPFInbox compares against
    /// ObjectUserType.Instructor to decide which text box and commands a user gets.
    /// </summary>
    public interface INordeDorControl
    {
        event EventHandler DySizeChanged;
        Guid UniqueID { get; set; }
        ObjectUserType UserType { get; set; }
        bool Removable { get; set; }
        bool Selectable { get; set; }
        void CleanUpForDisposal();
    }
    /// <summary>
    /// None (0) is no tool. Values run 1 to 14 from CircleTool. PaletteTool jumps to 17, and the
    /// later entries continue at 18 and up.
    /// </summary>
    public enum toolType
    {
        None = 0,
        CircleTool = 1,
        LineTool,
        RectangleTool,
        ArrowTool,
        PenTool,
        TextTool,
        EraserTool,
        TableTool,
        AnswerBoxTool,
        StraightLineTool,
        PointerTool,
        RichTextTool,
        HighlighterTool,
        SelectionTool,
        /// <summary>
        /// Values 15 and 16 have no name, so GPCircleTool is 18, TextModeTool 19 and SelectionBox
        /// 20; adding an entry after PaletteTool shifts these numbers, while adding one before it
        /// does not move PaletteTool.
        /// </summary>
        PaletteTool = 17,
        GPCircleTool,
        TextModeTool,
        SelectionBox
    }
}
