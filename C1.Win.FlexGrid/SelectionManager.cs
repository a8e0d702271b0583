/*
 * Tracks the grid's current selection in every selection mode and keeps three things in step: a
 * CellRange, references to the row and column objects at its ends, and the Selected flag of each
 * row. Range changes go through ApplySelection, reached directly or through SelectRange and
 * SelectRanges. It records PreviousSelection and PendingSelection, raises BeforeSelChange, may
 * stop there when IsSuspended is set, updates row flags, stores the range, then raises
 * AfterSelChange and repaint requests. SelectRowRange and SetRowSelected follow the same
 * Before/After order for list and checkbox style row selection. ClampSelection uses the stored end
 * references to re-locate the selection after rows or columns change.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexGrid.Localization;

namespace C1.Win.FlexGrid
{
    internal class SelectionManager
    {
        internal GridHost Grid;
        internal SelectionModeEnum CurrentMode;
        /// <summary>
        /// The active range; r1/c1 is the anchor and focus cell, r2/c2 the far corner that ShowCell
        /// scrolls to.
        /// </summary>
        internal CellRange Selection;
        /// <summary>
        /// Row and column objects at the four ends of Selection, kept so ClampIndex can follow a
        /// row or column to its new index after the collection changes; null where the index is
        /// outside the grid.
        /// </summary>
        internal RowCol RowStart;
        internal RowCol RowEnd;
        internal RowCol ColStart;
        internal RowCol ColEnd;
        /// <summary>
        /// Set before BeforeSelChange is raised, so handlers can compare the old range
        /// (PreviousSelection) with the requested one (PendingSelection).
        /// </summary>
        internal CellRange PreviousSelection;
        internal CellRange PendingSelection;
        /// <summary>
        /// When true, the change methods return right after BeforeSelChange without changing
        /// anything, unless the caller passes withAnimation true.
        /// </summary>
        internal bool IsSuspended;
        /// <summary>
        /// True only while SelectRange or SelectRanges is inside its ApplySelection call.
        /// </summary>
        internal bool IsUpdating;
        /// <summary>
        /// Extra ranges used in MultiRange mode; ContainsCell checks them before Selection, and
        /// SelectRanges also stores its last range here.
        /// </summary>
        private List<CellRange> MultiRanges;

        internal SelectionManager(GridHost grid)
        {
            Grid = grid;
            CurrentMode = SelectionModeEnum.Default;
            // Starts at (-2, -2), the lowest index IsOutOfRange still accepts, so the initial
            // range is valid but covers no real cell.
            Selection = new CellRange(Grid, -2, -2);
            MultiRanges = new List<CellRange>();
        }

        internal SelectionModeEnum SelectionMode
        {
            get { return CurrentMode; }
            set
            {
                if (CurrentMode == value) { return; }
                // Switching to ListBox or CheckBox clears the row flags under the current
                // Selection, because in those modes the row flags themselves define the selection.
                if (value == SelectionModeEnum.ListBox || value == SelectionModeEnum.CheckBox)
                {
                    SelectRangeRows(Selection, false);
                }
                CurrentMode = value;
                Grid.NotifyChanged(GridChangedTypeEnum.RepaintGrid);
            }
        }

        internal bool IsRowMode
        {
            get
            {
                // Row-based modes select whole rows; ListBox and CheckBox also count because their
                // selection lives in the row flags.
                switch (SelectionMode)
                {
                    case SelectionModeEnum.Row:
                    case SelectionModeEnum.RowRange:
                    case SelectionModeEnum.ListBox:
                    case SelectionModeEnum.CheckBox:
                        return true;
                    default:
                        return false;
                }
            }
        }
        
        internal void SelectRanges(C1FlexGridBase c1FlexGridBase, IList<CellRange> ranges, bool showCell, bool withAnimation)
        {
            // Checks the mode and ends editing, then validates every range before touching any
            // state, so one bad range throws with nothing changed; an empty list makes
            // ranges.Last() throw InvalidOperationException.
            if (SelectionMode != SelectionModeEnum.MultiRange)
            {
                throw new InvalidOperationException(Strings.Errors.SelectionModeIsNotMultiRange);
            }
            if (c1FlexGridBase != null && !c1FlexGridBase.FinishEditing())
            {
                return;
            }
            foreach (CellRange range in ranges)
            {
                if (IsOutOfRange(range))
                {
                    throw new IndexOutOfRangeException(Strings.Errors.InvalidSelectParam);
                }
            }
            PreviousSelection = Selection;
            PendingSelection = ranges.Last();
            Grid.NotifyChanged(GridChangedTypeEnum.BeforeSelChange);
            // When suspended, handlers have seen BeforeSelChange with PendingSelection set to the
            // last range, but the selection itself stays as it was.
            if (IsSuspended && !withAnimation)
            {
                return;
            }
            ClearRanges();
            // For ranges [A, B, C], A and B get only row flags and a repaint, while C becomes
            // Selection through ApplySelection; C also stays in MultiRanges, so ContainsCell finds
            // it either way.
            MultiRanges.AddRange(ranges);
            foreach (CellRange range in ranges.Take(ranges.Count - 1))
            {
                SelectRangeRows(range, true);
                Grid.NotifyChanged(GridChangedTypeEnum.RepaintRange, range);
            }
            IsUpdating = true;
            CellRange last = ranges.Last();
            // isMultiSelection true stops ApplySelection from raising BeforeSelChange a second
            // time and from repeating the suspension check.
            ApplySelection(c1FlexGridBase, last, showCell, withAnimation, true);
            IsUpdating = false;
        }

        internal void SelectRange(C1FlexGridBase c1FlexGridBase, CellRange range, bool showCell, bool withAnimation)
        {
            IsUpdating = true;
            ApplySelection(c1FlexGridBase, range, showCell, withAnimation, false);
            IsUpdating = false;
        }

        internal void ApplySelection(C1FlexGridBase c1FlexGridBase, CellRange range, bool showCell, bool withAnimation, bool isMultiSelection)
        {
            // An equal range is ignored except in ListBox mode, where applying it again resets the
            // row flags to exactly that range.
            if (range.Equals(Selection) && CurrentMode != SelectionModeEnum.ListBox)
            {
                return;
            }        
            if (IsOutOfRange(range))
            {
                throw new IndexOutOfRangeException(Strings.Errors.InvalidSelectParam);
            }
            // A false result from FinishEditing means editing could not end, so the selection is
            // left unchanged.
            if (c1FlexGridBase != null && !c1FlexGridBase.FinishEditing())
            {
                return;
            }
            if (IsOutOfRange(range))
            {
                range = new CellRange(Grid, -1, -1);
            }
            if (CurrentMode == SelectionModeEnum.ListBox)
            {
                Grid.Rows.SelectedChanged = true;
            }

            PreviousSelection = Selection;
            PendingSelection = range;

            if (!isMultiSelection)
            {
                Grid.NotifyChanged(GridChangedTypeEnum.BeforeSelChange);
                if (IsSuspended && !withAnimation) { return; }
            }

            // Each row's flag is set to whether the new range covers it. Rows for which
            // SetSelected returns true are counted, and the first and last such index is kept for
            // the RowSelected notice.
            if (CurrentMode == SelectionModeEnum.ListBox && !withAnimation)
            {
                int startSelRow = -1;
                int lastSelRow = -1;
                int n = 0;
                var rows = Grid.Rows;
                for (int i = 0; i < rows.Count; i++)
                {
                    bool newSelected = range.ContainsRow(i);
                    // When Grid.Options.p_p is bb.i, bb.j or bb.k, rows whose IsVisible is false are
                    // never selected.
                    if (Grid.Options.p_p == bb.i || Grid.Options.p_p == bb.j || Grid.Options.p_p == bb.k)
                    {
                        newSelected = newSelected && Grid.Rows[i].IsVisible;
                    }
                    if (rows[i].SetSelected(newSelected, false))
                    {
                        if (startSelRow < 0)
                        {
                            startSelRow = i;
                        }
                        lastSelRow = i;
                        n++;
                    }
                }

                // With one or two counted rows, each gets its own notice; rows 3 and 9 give two
                // notices rather than the span 3..9. Otherwise one span notice is raised, which is
                // (-1, -1) when no row was counted.
                if (n > 0 && n <= 2)
                {
                    Grid.NotifyChanged(GridChangedTypeEnum.RowSelected, startSelRow, -1, startSelRow, -1);
                    if (lastSelRow != startSelRow)
                    {
                        Grid.NotifyChanged(GridChangedTypeEnum.RowSelected, lastSelRow, -1, lastSelRow, -1);
                    }
                }
                else
                {
                    Grid.NotifyChanged(GridChangedTypeEnum.RowSelected, startSelRow, -1, lastSelRow, -1);
                }
            }

            switch (CurrentMode)
            {
                // In MultiRange mode the old range keeps its row flags if it is one of the stored
                // ranges; in ListBox mode the flags were set above, and in CheckBox mode the flags
                // are left alone.
                case SelectionModeEnum.MultiRange:
                    if (!MultiRanges.Contains(PreviousSelection))
                    {
                        SelectRangeRows(PreviousSelection, false);
                    }
                    SelectRangeRows(range, true);
                    break;
                case SelectionModeEnum.ListBox:
                    break;
                case SelectionModeEnum.CheckBox:
                    break;
                default:
                    SelectRangeRows(PreviousSelection, false);
                    SelectRangeRows(range, true);
                    break;
            }

            // hCr is the old area to repaint and iCr the new one. ListBox repaints only the two
            // focus cells, Row modes stretch across scrollable columns, Column modes down
            // scrollable rows, and other modes use the union of old and new ranges for both when
            // it is valid.
            CellRange hCr = Selection;
            CellRange iCr = range;
            switch (CurrentMode)
            {
                case SelectionModeEnum.ListBox:
                    hCr = new CellRange(Grid, Selection.r1, Selection.c1);
                    iCr = new CellRange(Grid, range.r1, range.c1);
                    break;
                case SelectionModeEnum.Row:
                case SelectionModeEnum.RowRange:
                    int startColumn = Grid.Cols.Fixed;
                    int endColumn = Grid.Cols.Count - 1;
                    hCr = new CellRange(Grid, Selection.r1, startColumn, Selection.r2, endColumn);
                    iCr = new CellRange(Grid, range.r1, startColumn, range.r2, endColumn);
                    break;
                case SelectionModeEnum.Column:
                case SelectionModeEnum.ColumnRange:
                    int startRow = Grid.Rows.Fixed;
                    int endRow = Grid.Rows.Count - 1;
                    hCr = new CellRange(Grid, startRow, Selection.c1, endRow, Selection.c2);
                    iCr = new CellRange(Grid, startRow, range.c1, endRow, range.c2);
                    break;
                default:
                    CellRange rg = Selection.Union(range);
                    if (rg.IsValid)
                    {
                        hCr = iCr = rg;
                    }
                    break;
            }
            // Selection is stored before CursorMoved and AfterSelChange so that handlers already
            // see the new range.
            SetSelection(range);

            // The cursor moves to the top-left of the new repaint area; in Row modes that is
            // column Cols.Fixed, not range.c1.
            Grid.Editor.CursorMoved(iCr.r1, iCr.c1);
            Grid.NotifyChanged(GridChangedTypeEnum.AfterSelChange);

            if (Grid.Options.MarqueeStyle.BorderMode == MarqueeBorderMode.CellRange)
            {
                hCr.Expand(5, 5);
            }
            // Without a control, scrollRect stays empty, so the clipping below is skipped and the
            // whole area is repainted.
            Rectangle scrollRect = Rectangle.Empty;
            if (c1FlexGridBase != null)
            {
                scrollRect = c1FlexGridBase.ScrollableRectangle;
            }
            // Only when neither corner lies in a fixed cell is the area clipped to the scrollable
            // range; an invalid intersection keeps the unclipped area.
            if (c1FlexGridBase != null && !c1FlexGridBase.IsFixedCell(hCr.r1, hCr.c1) && !c1FlexGridBase.IsFixedCell(hCr.r2, hCr.c2) &&
                scrollRect.Width > 0 && scrollRect.Height > 0)
            {
                CellRange notFrozenCr = hCr.Intersect(c1FlexGridBase.ScrollableRange);
                if (notFrozenCr.IsValid)
                {
                    hCr = notFrozenCr;
                }
            }
            Grid.NotifyChanged(GridChangedTypeEnum.RepaintRange, hCr); // previous marquee area repainting is needed, so pass it as a param

            if (showCell && c1FlexGridBase != null)
            {
                //Execute updating to show the selected cell properly
                Grid.NotifyChanged(GridChangedTypeEnum.Update);
                // Scrolls to the far corner (r2, c2), not to the anchor.
                c1FlexGridBase.ShowCell(Selection.r2, Selection.c2);
            }

            if (Grid.Options.MarqueeStyle.BorderMode == MarqueeBorderMode.CellRange)
            {
                iCr.Expand(5, 5);
            }

            // Same clipping as for the old area, applied to the new one.
            if (c1FlexGridBase != null && !c1FlexGridBase.IsFixedCell(iCr.r1, iCr.c1) && !c1FlexGridBase.IsFixedCell(iCr.r2, iCr.c2) &&
                scrollRect.Width > 0 && scrollRect.Height > 0)
            {
                CellRange notFrozenCr = iCr.Intersect(c1FlexGridBase.ScrollableRange);
                if (notFrozenCr.IsValid)
                {
                    iCr = notFrozenCr;
                }
            }
            Grid.NotifyChanged(GridChangedTypeEnum.RepaintRange, iCr); // new marquee range
        }

        /// <summary>
        /// Row selection for list-style input; the control must not be null here because it is
        /// dereferenced at once. A null listAnchor collapses the selection to row r, while a
        /// non-null one extends it from the anchor row r1 to r.
        /// </summary>
        internal void SelectRowRange(C1FlexGridBase c1FlexGridBase, int r, int c, bool sel, RowCollection listAnchor)
        {
            GridHost gd = Grid;
            RowCollection rws = gd.Rows;
            if (!c1FlexGridBase.FinishEditing()) { return; }
            // Flagged before BeforeSelChange; CancelIfSuspended turns the flag back off when the
            // change is stopped.
            rws.SelectedChanged = true;
            if (listAnchor == null)
            {
                PreviousSelection = PendingSelection = Selection;
                PendingSelection.r1 = PendingSelection.r2 = r;
                gd.NotifyChanged(GridChangedTypeEnum.BeforeSelChange);
                if (CancelIfSuspended(rws)) { return; }
                // The old area is repainted before Selection moves to row r, so its marquee is
                // cleared.
                gd.NotifyChanged(GridChangedTypeEnum.RepaintRange, Selection);
                Selection.r1 = Selection.r2 = r;
                // The column follows only a click on a scrollable column; a click on a fixed
                // column keeps the current columns.
                if (c >= gd.Cols.Fixed) { Selection.c1 = Selection.c2 = c; }
                RowEnd = RowStart = rws[r];
                rws[r].SetSelected(sel, false);
                gd.NotifyChanged(GridChangedTypeEnum.RowSelected, Selection);
                gd.NotifyChanged(GridChangedTypeEnum.AfterSelChange, r, -1);
            }
            else
            {
                int startSelRow = -1;
                int endSelRow = -1;
                PreviousSelection = PendingSelection = Selection;
                // Example: Selection rows 2..6 with anchor 2 and r = 4 gives PendingSelection rows
                // 2..4. Rows 5 and 6 drop out and return to their listAnchor state, then rows 2..4
                // get sel.
                PendingSelection.r2 = r;
                gd.NotifyChanged(GridChangedTypeEnum.BeforeSelChange);
                if (CancelIfSuspended(rws)) { return; }
                // Rows leaving the range get back the state recorded in listAnchor. The second loop then
                // applies sel to every row of the new range.
                for (int i = Selection.TopRow; i <= Selection.BottomRow; i++)
                {
                    if (!PendingSelection.ContainsRow(i))
                    {
                        bool newSelected = listAnchor.Contains(rws[i]);
                        if (rws[i].SetSelected(newSelected, false))
                        {
                            if (startSelRow < 0)
                            {
                                startSelRow = i;
                            }
                            endSelRow = i;
                        }
                    }
                }

                Selection = PendingSelection;
                RowEnd = rws[r];
                //make selected new range selected again
                for (int i = Selection.TopRow; i <= Selection.BottomRow; i++)
                {
                    if (rws[i].SetSelected(sel, false))
                    {
                        if (startSelRow < 0)
                        {
                            startSelRow = i;
                        }
                        endSelRow = i;
                    }
                }
                
                // The span covers every row whose SetSelected returned true in either loop; it is
                // (-1, -1) when none did.
                gd.NotifyChanged(GridChangedTypeEnum.RowSelected, startSelRow, -1, endSelRow, -1);
                gd.NotifyChanged(GridChangedTypeEnum.AfterSelChange, startSelRow, -1, endSelRow, -1);
                c1FlexGridBase.BringIntoView(r, c, true, false);
            }
        
        }

        /// <summary>
        /// Checkbox-style toggle of row r. The control must not be null because it is dereferenced
        /// at once. It propagates through the tree and the fixed header rows, then rebuilds
        /// Selection as the span of flagged rows.
        /// </summary>
        internal void SetRowSelected(C1FlexGridBase c1FlexGridBase, int r, int c, bool sel)
        {
            if (!c1FlexGridBase.FinishEditing()) { return; }
            Grid.Rows.SelectedChanged = true;
            PreviousSelection = PendingSelection = Selection;
            Grid.NotifyChanged(GridChangedTypeEnum.BeforeSelChange);
            if (CancelIfSuspended(Grid.Rows)) { return; }
            // A fixed (header) row toggles every row, fixed rows included.
            if (r < c1FlexGridBase.Rows.Fixed)
            {
                foreach (Row row in c1FlexGridBase.Rows)
                {
                    row.Selected = sel;
                }
            }
            else
            {
                // A node row passes sel to all rows GetChildRows yields for it.
                if (c1FlexGridBase.Rows[r].IsNode)
                {
                    c1FlexGridBase.Rows[r].Selected = sel;
                    foreach (Row row1 in GetChildRows(r))
                    {
                        row1.Selected = sel;
                    }
                }
                else
                {
                    c1FlexGridBase.Rows[r].Selected = sel;
                    if (sel && c1FlexGridBase.Rows[r].Node != null)
                    {
                        Node pnode = c1FlexGridBase.Rows[r].Node;
                        // Checking walks up from the row's Node through each Parent; each ancestor
                        // whose child rows are all selected gets checked. The walk goes on upward
                        // even when one level is not complete.
                        while (pnode != null)
                        {
                            bool bAllDown = true;
                            foreach (Row row1 in GetChildRows(pnode.Row.Index))
                            {
                                if (!row1.Selected)
                                {
                                    bAllDown = false;
                                    break;
                                }
                            }
                            if (bAllDown)
                            {
                                pnode.Row.Selected = true;
                            }
                            pnode = pnode.Parent;
                        }
                    }
                    else if (!sel && c1FlexGridBase.Rows[r].Node != null)
                    {
                        // Unchecking clears every ancestor in the chain, since none of them can
                        // still have all children selected.
                        Node pnode = c1FlexGridBase.Rows[r].Node;
                        while (pnode != null)
                        {
                            pnode.Row.Selected = false;
                            pnode = pnode.Parent;
                        }
                    }
                    // Example: with 1 fixed row and 10 rows, the header rows are checked once 9
                    // rows are selected; any uncheck clears them.
                    if (sel && c1FlexGridBase.Rows.Selected.Count == Grid.Rows.Count - Grid.Rows.Fixed)
                    {
                        for (int i = 0; i < Grid.Rows.Fixed; i++)
                        {
                            Grid.Rows[i].Selected = true;
                        }
                    }
                    else if (!sel && Grid.Rows.Fixed > 0)
                    {
                        for (int i = 0; i < Grid.Rows.Fixed; i++)
                        {
                            Grid.Rows[i].Selected = false;
                        }
                    }
                }
            }

            // The new Selection is the first to last flagged row, with both columns set to 0; with
            // no flagged rows both rows are -1.
            int startSelRow = -1;
            int endSelRow = -1;
            for (int i = 0; i < c1FlexGridBase.Rows.Count; i++)
            {
                if (c1FlexGridBase.Rows[i].Selected)
                {
                    if (startSelRow == -1) { startSelRow = i; }
                    if (i > endSelRow) { endSelRow = i; }
                }
            }

            PendingSelection.r1 = startSelRow;
            PendingSelection.c1 = 0;
            PendingSelection.r2 = endSelRow;
            PendingSelection.c2 = 0;
            Selection = PendingSelection;

            Grid.NotifyChanged(GridChangedTypeEnum.RowSelected, startSelRow, 0, endSelRow, 0);
            Grid.NotifyChanged(GridChangedTypeEnum.AfterSelChange, startSelRow, 0, endSelRow, 0);
            // Row flags may have changed anywhere in the tree, so the whole control is invalidated
            // instead of one range.
            c1FlexGridBase.Invalidate();
        }

        private bool CancelIfSuspended(RowCollection rows)
        {
            // Clears SelectedChanged so a stopped change is not reported as a row change.
            if (IsSuspended)
            {
                rows.SelectedChanged = false;
                return true;
            }
            return false;
        }

        internal bool IsCellSelected(int r, int c)
        {
            // Column 0 of a fixed row acts as a select-all box, checked only when Selected.Count
            // equals Rows.Count, fixed rows included.
            if (c == 0 && Grid.Rows.Fixed > r)
            {
                return Grid.Rows.Selected.Count == Grid.Rows.Count;
            }
            // Column 0 of a node row is checked when every non-node descendant is selected; a node
            // with no such descendants counts as checked.
            if (c == 0 && Grid.Rows[r].IsNode)
            {
                foreach (Row row in GetChildRows(r))
                {
                    if (!row.IsNode)
                    {
                        if (!row.Selected)
                        {
                            return false;
                        }
                    }
                }
                return true;
            }
            return Grid.Rows[r].Selected;
        }

        // tree-node checkbox state derived from its child rows
        internal bool IsCellPartiallySelected(int r, int c)
        {
            // Example: with 10 rows, 4 of them selected gives true, while 0 or 10 give false.
            if (c == 0 && r < Grid.Rows.Fixed)
            {
                return Grid.Rows.Selected.Count != 0 && !(Grid.Rows.Selected.Count == Grid.Rows.Count);
            }
            else if (c == 0 && Grid.Rows[r].IsNode)
            {
                int childRowsCount = 0;
                int selctedChildsCount = 0;
                foreach (Row row in GetChildRows(r))
                {
                    if (!row.IsNode)
                    {
                        if (row.Selected)
                        {
                            selctedChildsCount++;
                        }
                        childRowsCount++;
                    }
                }
                // Example: a node over 3 leaf rows with 1 selected is partial; 0 or 3 selected, or
                // no leaf rows, is not.
                if (childRowsCount == 0) { return false; }
                if (selctedChildsCount == childRowsCount) { return false; }
                if (selctedChildsCount == 0) { return false; }
                return true;
            }
            return false;
        }


        internal bool ContainsCell(int r, int c)
        {
            // Cells outside the grid are never contained, whatever the mode.
            if (Grid.IsCellOutside(r, c)) { return false; }
            switch (CurrentMode)
            {
                // Cell, Row and Column modes look only at the anchor (r1 or c1), so a wider range
                // stored in Selection does not widen the hit test.
                case SelectionModeEnum.Cell:
                    if (r == Selection.r1 && c == Selection.c1)
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.CellRange:
                    if (Selection.Contains(r, c))
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.Default:
                    if (Selection.Contains(r, c))
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.Row:
                    if (r == Selection.r1)
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.RowRange:
                    if (Selection.ContainsRow(r))
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.Column:
                    if (c == Selection.c1)
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.ColumnRange:
                    if (Selection.ContainsCol(c))
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.MultiRange:
                    foreach (CellRange range in MultiRanges)
                    {
                        if (range.Contains(r, c))
                        {
                            return true;
                        }
                    }
                    if (Selection.Contains(r, c))
                    {
                        return true;
                    }
                    break;
                case SelectionModeEnum.ListBox:
                case SelectionModeEnum.CheckBox:
                    // ListBox and CheckBox use the flags: a cell is contained when its row or its
                    // column is selected.
                    return r < Grid.Rows.Count && c < Grid.Cols.Count && 
                        (Grid.Rows[r].Selected || Grid.Cols[c].Selected);
            }
            return false;
        }

        internal bool AllowsRangeSelection()
        {
            switch (CurrentMode)
            {
                case SelectionModeEnum.Cell:
                case SelectionModeEnum.Row:
                case SelectionModeEnum.Column:
                    return false;
                default:
                    return true;
            }
        }

        /// <summary>
        /// The focus cell is the anchor corner (r1, c1), not the scrolled-to corner (r2, c2).
        /// </summary>
        internal bool IsFocusCell(int r, int c)
        {
            return r == Selection.r1 && c == Selection.c1;
        }
        
        internal bool IsFocusCellVisible()
        {
            return !Grid.IsCellHidden(Selection.r1, Selection.c1);
        }

        internal CellRange GetSelection()
        {
            return Selection;
        }

        /// <summary>
        /// AsReadOnly returns a wrapper, so later changes to the stored ranges show through it.
        /// </summary>
        internal IList<CellRange> GetRanges()
        {
            return MultiRanges.AsReadOnly();
        }

        /// <summary>
        /// Stretches the selection to whole rows or columns. Example: with 1 fixed row and 20 rows,
        /// Column modes yield rows 1..19; other modes return the range unchanged.
        /// </summary>
        internal CellRange GetFullSelection()
        {
            CellRange crg = GetSelection();
            switch (SelectionMode)
            {
                case SelectionModeEnum.Column:
                case SelectionModeEnum.ColumnRange:
                    crg.r1 = Grid.Rows.Fixed;
                    crg.r2 = Grid.Rows.Count - 1;
                    break;
                case SelectionModeEnum.Row:
                case SelectionModeEnum.RowRange:
                case SelectionModeEnum.ListBox:
                    crg.c1 = Grid.Cols.Fixed;
                    crg.c2 = Grid.Cols.Count - 1;
                    break;
            }
            return crg;
        }

        /// <summary>
        /// X holds the column and Y the row.
        /// </summary>
        internal Point GetFocusPoint()
        {
            return new Point(Selection.c1, Selection.r1);
        }

        /// <summary>
        /// -2 and -1 are accepted as lower bounds; anything past the last index fails. With 10
        /// rows, r = 10 is out of range.
        /// </summary>
        internal bool IsOutOfRange(CellRange range)
        {
            if (range.r1 < -2 || range.c1 < -2 || range.r2 < -2 || range.c2 < -2) return true;
            GridHost gd = Grid;
            int max = gd.Rows.Count - 1;
            if (range.r1 > max || range.r2 > max) return true;
            max = gd.Cols.Count - 1;
            if (range.c1 > max || range.c2 > max) return true;
            return false;
        }

        internal void ClampSelection(GridChangedTypeEnum arg)
        {
            // Each corner is clamped against its stored row or column object, and the result is
            // applied only if a corner moved.
            PendingSelection = PreviousSelection = Selection;
            GridHost gd = Grid;
            int r = PendingSelection.r1;
            ClampIndex(gd.Rows, ref r, ref RowStart);
            PendingSelection.r1 = r;
            r = PendingSelection.r2;
            ClampIndex(gd.Rows, ref r, ref RowEnd);
            PendingSelection.r2 = r;
            r = PendingSelection.c1;
            ClampIndex(gd.Cols, ref r, ref ColStart);
            PendingSelection.c1 = r;
            r = PendingSelection.c2;
            ClampIndex(gd.Cols, ref r, ref ColEnd);
            PendingSelection.c2 = r;
            if (!PendingSelection.Equals(PreviousSelection))
            {
                // A null control skips editing and scrolling, and withAnimation true keeps a
                // suspended state from stopping the update.
                SelectRange(null, PendingSelection, false, true);
                Selection = PendingSelection;
            }
        }

        /// <summary>
        /// Resolves one index against its saved object; rowcol is updated to match the result.
        /// </summary>
        internal void ClampIndex(RowColCollection rc, ref int index, ref RowCol rowcol)
        {
            // -1 clears the reference.
            if (index == -1)
            {
                rowcol = null;
                return;
            }
            // An index in the fixed area, -2 included, moves to the first scrollable item when one
            // exists.
            if (index < rc.Fixed && rc.Count > rc.Fixed)
            {
                index = rc.Fixed;
                rowcol = rc[index];
                return;
            }
            if (index >= 0 && index < rc.Count && rc[index] == rowcol)
            {
                return;
            }
            // A saved object that still sits in the collection at a non-fixed position takes its
            // new index.
            if (rowcol != null && rc.Count >= rc.Fixed)
            {
                int i = rc.items.IndexOf(rowcol);
                if (i > -1 && i >= rc.Fixed)
                {
                    index = i;
                    return;
                }
            }
            // Otherwise a past-the-end index clamps to the last item. Example: Count 10, Fixed 1
            // and index 12 give 9. With Count 1 and Fixed 1 the result is -2 with a null
            // reference.
            if (index >= rc.Count)
            {
                index = rc.Count - 1;
                if (index < rc.Fixed)
                {
                    index = -2;
                }
            }
            rowcol = index > -1 ? rc[index] : null;
        }

        /// <summary>
        /// Only the row references are cleared; the column references are kept.
        /// </summary>
        internal void ClearRowReferences()
        {
            RowStart = RowEnd = null;
        }

        internal void MoveListBoxSelection(int r2, int r1)
        {
            // Moves the single ListBox flag from row r2 to row r1; it does nothing in other modes
            // or when both rows are the same.
            if (CurrentMode == SelectionModeEnum.ListBox && r2 != r1)
            {
                Grid.Rows[r2].SetSelected(false, false);
                Grid.Rows[r1].SetSelected(true, false);
            }
        }

        /// <summary>
        /// Stores the range and refreshes the four end references that ClampSelection later uses.
        /// </summary>
        internal void SetSelection(CellRange range)
        {
            GridHost gd = Grid;
            Selection = range;
            // Indices for which Grid.IsRowOutside or IsColOutside returns true store null instead of a row or column
            // reference.
            RowStart = gd.IsRowOutside(range.r1) ? null : gd.Rows[range.r1];
            RowEnd = gd.IsRowOutside(range.r2) ? null : gd.Rows[range.r2];
            ColStart = gd.IsColOutside(range.c1) ? null : gd.Cols[range.c1];
            ColEnd = gd.IsColOutside(range.c2) ? null : gd.Cols[range.c2];
        }

        //Multiple selection

        internal void AddCurrentRange()
        {
            // The current Selection is appended unless it equals (==) the last stored range, so
            // repeated calls do not stack duplicates.
            if (SelectionMode != SelectionModeEnum.MultiRange)
            {
                throw new InvalidOperationException(Strings.Errors.SelectionModeIsNotMultiRange);
            }
            if (MultiRanges.Count > 0 && MultiRanges.Last() == Selection) { return; }
            MultiRanges.Add(Selection);
        }

        internal void ReplaceCurrentRange()
        {
            SetLastRange(Selection);
        }

        /// <summary>
        /// The old last range loses its row flags before it is replaced; with no stored ranges, the
        /// new range is simply appended. The new range then gets its flags.
        /// </summary>
        internal void SetLastRange(CellRange range)
        {
            if (MultiRanges.Count > 0)
            {
                int lastpos = MultiRanges.Count - 1;
                SelectRangeRows(MultiRanges[lastpos], false);
                MultiRanges[lastpos] = range;
            }
            else
            {
                MultiRanges.Add(range);
            }
            SelectRangeRows(range, true);
        }

        internal void ExtendRange(int r, int c)
        {
            // Outside MultiRange mode this does nothing, whereas AddCurrentRange throws. The new
            // range runs from the anchor (r1, c1) to (r, c).
            if (SelectionMode != SelectionModeEnum.MultiRange) { return; }
            CellRange cr = new CellRange(Grid, Selection.r1, Selection.c1, r, c);
            SetLastRange(cr);
        }

        internal void ClearRanges()
        {
            // Each stored range is unflagged and repainted before the list is emptied.
            foreach (CellRange range in MultiRanges)
            {
                SelectRangeRows(range, false);
                Grid.NotifyChanged(GridChangedTypeEnum.RepaintRange, range);
            }
            MultiRanges.Clear();
        }

        private void SelectRangeRows(CellRange cr, bool sel)
        {
            // Nothing is done when the top row lies outside the grid; the bottom is clamped to the
            // last row, so with 8 rows a range over rows 5..12 touches rows 5..7.
            if (Grid.IsRowOutside(cr.TopRow))
            {
                return;
            }
            for (int i = cr.TopRow; i <= Math.Min(cr.BottomRow, Grid.Rows.Count - 1); i++)
            {
                Grid.Rows[i].SetSelected(sel, false);
            }
        }

        /// <summary>
        /// Lazily yields the rows after parentIndex until a row has no Node, or has a Node
        /// belonging to another row at a level not deeper than the parent's (level 0 when the
        /// parent has no Node). Example: parent at level 1 in row 3, row 4 at level 2 and row 6 at
        /// level 1 give rows 4 and 5, stopping at 6.
        /// </summary>
        private IEnumerable<Row> GetChildRows(int parentIndex)
        {
            RowCollection rws = Grid.Rows;
            // An index at or past the end yields nothing.
            if (rws.Count <= parentIndex) { yield break; }
            Row parentRow = rws[parentIndex];
            int level = parentRow.Node != null ? parentRow.Node.Level : 0;
            for (int i = parentIndex + 1; i < rws.Count; i++)
            {
                Node node = rws[i].Node;
                if (node == null || (node.Row != parentRow && node.Level <= level)) { yield break; }
                yield return rws[i];
            }
        }
    }
}
