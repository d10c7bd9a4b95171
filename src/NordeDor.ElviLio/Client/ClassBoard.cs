/*
 * Tracks which boards are present and which page each one shows. BoardConfiguration holds a list
 * of Board objects that starts with one default board. The first session update discards that
 * default, and later updates add, replace or drop boards by BoardIndex. A sync message goes to
 * every board: each one either takes the sent page and pin state, or, when synchronised and
 * unpinned, follows the sent page shifted by its own offset. ControlExpandEventArgs is a separate
 * carrier for a top position and a size difference.
 */
using System;
using NordeDor.ElviLio.Commands;

using NordeDor.ElviLio;

namespace NordeDor.ElviLio.Client
{
    public class BoardConfiguration
    {
        /// <summary>
        /// Holds Board instances only. Every read casts back to Board, and lookups go by BoardIndex
        /// rather than list position.
        /// </summary>
        private System.Collections.ArrayList m_Boards = new System.Collections.ArrayList();
        /// <summary>
        /// False until the first session update, which uses it to drop the default board exactly
        /// once.
        /// </summary>
        private bool Modified;
        public BoardConfiguration()
        {
            // The default board has index 1, page 1 and offset 0, so lookups find something before
            // any session config arrives.
            m_Boards.Add(new Board());
        }

        /// <summary>
        /// Linear search by BoardIndex, not by list position; returns the first match or null.
        /// </summary>
        public Board Item(int index)
        {
            for (int i = 0; i < m_Boards.Count; i++)
            {
                if (((Board)m_Boards[i]).BoardIndex == index)
                    return (Board)m_Boards[i];
            }
            return null;
        }

        /// <summary>
        /// Returns the list position of the board whose BoardIndex matches cfg.boardIndex, or -1.
        /// The update method calls it only after Item has found a match.
        /// </summary>
        public int IndexOf(SessionConfig cfg)
        {
            for (int i = 0; i < m_Boards.Count; i++)
            {
                if (((Board)m_Boards[i]).BoardIndex == cfg.boardIndex)
                    return i;
            }
            return -1;
        }

        public void update(SessionConfig cfg)
        {
            if (Modified == false)
            {
                Modified = true;
                // Removes the seeded default board, so from here the list holds only boards named
                // by session configs.
                m_Boards.RemoveAt(0);
            }

            if (cfg.connecting)
            {
                if (Item(cfg.boardIndex) == null)
                {
                    m_Boards.Add(new Board(cfg));


                }
                else
                {

                    // Replacing instead of editing moves the board to the end of the list, resets
                    // PageNum to 1 and Pinned to false, and takes the new offset from cfg.
                    m_Boards.RemoveAt(IndexOf(cfg));
                    m_Boards.Add(new Board(cfg));
                }
            }
            else
            {
                // A disconnect never removes a board while it is the only one left in the list.
                if (Item(cfg.boardIndex) != null && m_Boards.Count != 1)
                {
                    m_Boards.RemoveAt(IndexOf(cfg));
                }
            }
        }
        public void update(MBSync sync)
        {
            for (int i = 0; i < m_Boards.Count; i++)
            {
                ((Board)m_Boards[i]).Update(sync);
            }
        }
        /// <summary>
        /// Starts from 0, so an empty list, or one with only negative indexes, gives 0.
        /// </summary>
        public int MaxIndex()
        {
            int max = 0;
            for (int i = 0; i < m_Boards.Count; i++)
            {
                if (((Board)m_Boards[i]).BoardIndex >= max)
                    max = ((Board)m_Boards[i]).BoardIndex;
            }
            return max;

        }
        public int ReturnOffsetZero()
        {
            // This function will return the board that does not
            //  have an offset (is still synchronized).
            int i;
            for (i = 0; i < m_Boards.Count; i++)
                if (((Board)m_Boards[i]).SynchOffset == 0)
                    return ((Board)m_Boards[i]).PageNum;

            // Fallback when no board has a zero offset: the page of the board with the lowest
            // BoardIndex, or -1 if the list is empty. For example, boards 3 (page 5) and 2 (page
            // 7) give 7.
            int placeHolder = -1;
            int v = 99999;
            if (m_Boards.Count >= 1)
            {
                v = ((Board)m_Boards[0]).BoardIndex;
                placeHolder = ((Board)m_Boards[0]).PageNum;
            }
            for (i = 0; i < m_Boards.Count; i++)
            {
                if (((Board)m_Boards[i]).BoardIndex < v)
                {
                    v = ((Board)m_Boards[i]).BoardIndex;
                    placeHolder = ((Board)m_Boards[i]).PageNum;
                }

            }
            return placeHolder;
        }
    }

    /// <summary>
    /// One display board: its index, its current page, its offset from the synchronised page, and
    /// whether it is pinned.
    /// </summary>
    public class Board
    {
        public int BoardIndex=1;
        public int PageNum=1;
        /// <summary>
        /// Update adds this to the synced page number; a zero value marks the board
        /// ReturnOffsetZero prefers.
        /// </summary>
        public int SynchOffset;
        public bool Pinned;
        public Board(SessionConfig cfg)
        {
            BoardIndex = cfg.boardIndex;
            SynchOffset = cfg.synchOffset;
        }

        public Board(int BoardIndex, int SynchOffset)
        {
            this.BoardIndex = BoardIndex;
            this.SynchOffset = SynchOffset;
        }
        public Board() { }

        public void Update(MBSync sync)
        {
            // If the board numbers are the same, that means 
            // this is the board we're looking for.
            if (this.BoardIndex == sync.boardIndex)
            {
                // The board named in the message takes its pin state and page directly, ignoring
                // its offset.
                Pinned = sync.pinned;
                PageNum = sync.pageNum;
            }
            else
            {
                // This updates the page number if the board is synced
                //  and not pinned.
                if (sync.boardSynch && !Pinned)
                {
                    // Follows the synced page shifted by this board's offset, clamped to at least
                    // 1. Offset 2 at page 5 gives 7; offset -3 at page 2 gives -1, stored as 1.
                    this.PageNum = this.SynchOffset + sync.pageNum;
                    if (PageNum <= 0)
                        PageNum = 1;
                }
            }
        }
    }

    /// <summary>
    /// Carries a new top position and a size difference, fixed at construction and read-only
    /// afterwards.
    /// </summary>
    public class ControlExpandEventArgs : EventArgs
    {
        private int _top;
        private int _diff;

        public ControlExpandEventArgs(int newTop, int newDiff)
        {
            this._top = newTop;
            this._diff = newDiff;
        }

        public int Difference
        {
            get { return this._diff; }
        }

        public int Top
        {
            get { return this._top; }
        }
    }
}
