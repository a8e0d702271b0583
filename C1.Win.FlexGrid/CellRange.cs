using System;

namespace C1.Win.FlexGrid
{
    /// <summary>
    /// A block of cells from (r1, c1) to (r2, c2); r1/c1 is the anchor, so r2 may be above r1.
    /// </summary>
    public struct CellRange
    {
        internal GridHost g;
        public int r1;
        public int c1;
        public int r2;
        public int c2;

        internal CellRange(GridHost grid, int r, int c) : this(grid, r, c, r, c) { }

        internal CellRange(GridHost grid, int r1, int c1, int r2, int c2)
        {
            g = grid;
            this.r1 = r1;
            this.c1 = c1;
            this.r2 = r2;
            this.c2 = c2;
        }

        public int TopRow { get { return Math.Min(r1, r2); } }
        public int BottomRow { get { return Math.Max(r1, r2); } }
        public int LeftCol { get { return Math.Min(c1, c2); } }
        public int RightCol { get { return Math.Max(c1, c2); } }

        /// <summary>True when every corner lies inside the grid.</summary>
        public bool IsValid
        {
            get
            {
                if (g == null || TopRow < 0 || LeftCol < 0) { return false; }
                return BottomRow < g.Rows.Count && RightCol < g.Cols.Count;
            }
        }

        public bool Contains(int row, int col) { return ContainsRow(row) && ContainsCol(col); }
        public bool ContainsRow(int row) { return row >= TopRow && row <= BottomRow; }
        public bool ContainsCol(int col) { return col >= LeftCol && col <= RightCol; }

        /// <summary>The smallest range holding both ranges.</summary>
        internal CellRange Union(CellRange other)
        {
            return new CellRange(g, Math.Min(TopRow, other.TopRow), Math.Min(LeftCol, other.LeftCol),
                Math.Max(BottomRow, other.BottomRow), Math.Max(RightCol, other.RightCol));
        }

        /// <summary>The part of this range inside <paramref name="area"/>; invalid when they don't meet.</summary>
        internal CellRange Intersect(CellRange area)
        {
            int top = Math.Max(TopRow, area.TopRow), bottom = Math.Min(BottomRow, area.BottomRow);
            int left = Math.Max(LeftCol, area.LeftCol), right = Math.Min(RightCol, area.RightCol);
            if (top > bottom || left > right) { return new CellRange(g, -1, -1); }
            return new CellRange(g, top, left, bottom, right);
        }

        /// <summary>Widens the range by the given rows and columns on every side, within the grid.</summary>
        internal void Expand(int rows, int cols)
        {
            int top = Math.Max(0, TopRow - rows), left = Math.Max(0, LeftCol - cols);
            int bottom = BottomRow + rows, right = RightCol + cols;
            if (g != null)
            {
                bottom = Math.Min(bottom, g.Rows.Count - 1);
                right = Math.Min(right, g.Cols.Count - 1);
            }
            r1 = top; c1 = left; r2 = bottom; c2 = right;
        }

        public override bool Equals(object obj)
        {
            if (!(obj is CellRange)) { return false; }
            CellRange o = (CellRange)obj;
            return r1 == o.r1 && c1 == o.c1 && r2 == o.r2 && c2 == o.c2;
        }

        public override int GetHashCode() { return ((r1 * 397 ^ c1) * 397 ^ r2) * 397 ^ c2; }

        public static bool operator ==(CellRange a, CellRange b) { return a.Equals(b); }
        public static bool operator !=(CellRange a, CellRange b) { return !a.Equals(b); }
    }
}
