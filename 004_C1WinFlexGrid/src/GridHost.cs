using System;

namespace C1.Win.FlexGrid
{
    /// <summary>
    /// The grid's model as SelectionManager sees it: rows (k), columns (l), options (p_b) and the
    /// cell editor (v). m_bo reports a change back to the control.
    /// </summary>
    internal class GridHost
    {
        internal C1FlexGridBase owner;
        internal RowCollection k;
        internal ColumnCollection l;
        internal GridOptions p_b = new GridOptions();
        internal CellEditor v;

        internal GridHost(C1FlexGridBase owner)
        {
            this.owner = owner;
            k = new RowCollection(this);
            l = new ColumnCollection(this);
            v = new CellEditor(owner);
        }

        internal void m_bo(GridChangedTypeEnum e) { m_bo(e, -1, -1, -1, -1); }
        internal void m_bo(GridChangedTypeEnum e, CellRange range) { m_bo(e, range.r1, range.c1, range.r2, range.c2); }
        internal void m_bo(GridChangedTypeEnum e, int r, int c) { m_bo(e, r, c, r, c); }
        internal void m_bo(GridChangedTypeEnum e, int r1, int c1, int r2, int c2) { owner.OnGridChanged(e, r1, c1, r2, c2); }

        /// <summary>True when the cell lies outside the grid.</summary>
        internal bool m_i(int r, int c) { return m_d(r) || m_e(c); }

        /// <summary>True when the cell can't be seen: outside the grid, or its row or column hidden.</summary>
        internal bool m_f(int r, int c) { return m_i(r, c) || !k[r].IsVisible || !l[c].Visible; }

        /// <summary>True when the row index is outside the grid.</summary>
        internal bool m_d(int r) { return r < 0 || r >= k.Count; }

        /// <summary>True when the column index is outside the grid.</summary>
        internal bool m_e(int c) { return c < 0 || c >= l.Count; }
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
