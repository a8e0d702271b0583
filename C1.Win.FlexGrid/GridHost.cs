using System;

namespace C1.Win.FlexGrid
{
    /// <summary>
    /// The grid's model as SelectionManager sees it: rows, columns, options and the
    /// cell editor. NotifyChanged reports a change back to the control.
    /// </summary>
    internal class GridHost
    {
        internal C1FlexGridBase owner;
        internal RowCollection Rows;
        internal ColumnCollection Cols;
        internal GridOptions Options = new GridOptions();
        internal CellEditor Editor;

        internal GridHost(C1FlexGridBase owner)
        {
            this.owner = owner;
            Rows = new RowCollection(this);
            Cols = new ColumnCollection(this);
            Editor = new CellEditor(owner);
        }

        internal void NotifyChanged(GridChangedTypeEnum e) { NotifyChanged(e, -1, -1, -1, -1); }
        internal void NotifyChanged(GridChangedTypeEnum e, CellRange range) { NotifyChanged(e, range.r1, range.c1, range.r2, range.c2); }
        internal void NotifyChanged(GridChangedTypeEnum e, int r, int c) { NotifyChanged(e, r, c, r, c); }
        internal void NotifyChanged(GridChangedTypeEnum e, int r1, int c1, int r2, int c2) { owner.OnGridChanged(e, r1, c1, r2, c2); }

        /// <summary>True when the cell lies outside the grid.</summary>
        internal bool IsCellOutside(int r, int c) { return IsRowOutside(r) || IsColOutside(c); }

        /// <summary>True when the cell can't be seen: outside the grid, or its row or column hidden.</summary>
        internal bool IsCellHidden(int r, int c) { return IsCellOutside(r, c) || !Rows[r].IsVisible || !Cols[c].Visible; }

        /// <summary>True when the row index is outside the grid.</summary>
        internal bool IsRowOutside(int r) { return r < 0 || r >= Rows.Count; }

        /// <summary>True when the column index is outside the grid.</summary>
        internal bool IsColOutside(int c) { return c < 0 || c >= Cols.Count; }
    }

    internal class GridOptions
    {
        /// <summary>bb.i, bb.j and bb.k keep hidden rows out of a ListBox selection.</summary>
        internal bb p_p = bb.h;
        internal MarqueeStyle MarqueeStyle = new MarqueeStyle();
    }

    internal class MarqueeStyle
    {
        internal MarqueeBorderMode BorderMode = MarqueeBorderMode.None;
    }
}
