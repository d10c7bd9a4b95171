using System;
using System.Drawing;

namespace NordeDor.ElviLio.Client
{
    /// <summary>
    /// One page thumbnail of a FilmStrip50: which page it shows, where its image file is and where
    /// the last redraw put it.
    /// </summary>
    public class FilmCell
    {
        public Guid ID;
        public int PageNum;
        public string ImageLocation = string.Empty;
        public Rectangle DrawingRect;
        public bool isCurrent;
        public bool isSelected;
        /// <summary>
        /// In a prepared notes strip: the page has been inserted into the notebook.
        /// </summary>
        public bool HasBeenAdded;
    }

    /// <summary>
    /// The film cell a FilmStrip50 event is about.
    /// </summary>
    public class FilmStripViewerEventArgs2 : EventArgs
    {
        public FilmCell filmCell;

        public FilmStripViewerEventArgs2(FilmCell cell)
        {
            filmCell = cell;
        }
    }
}
