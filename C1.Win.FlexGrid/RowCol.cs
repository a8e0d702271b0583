using System;
using System.Collections;
using System.Collections.Generic;

namespace C1.Win.FlexGrid
{
    /// <summary>Base of Row and Column: the grid it belongs to and its position.</summary>
    public abstract class RowCol
    {
        internal GridHost g;
        internal int index;

        internal RowCol(GridHost grid) { g = grid; }

        internal int Index { get { return index; } }
    }

    public class Row : RowCol
    {
        internal int height = -1;
        internal bool selected;
        // This grid builds no tree, so rows have no node.
        internal Node Node;
        private CellStyle style;

        internal Row(GridHost grid) : base(grid) { }

        /// <summary>The bound item shown in this row, Nothing for fixed rows and unbound grids.</summary>
        public object DataSource { get { return g.owner.GetRowData(index); } }

        public int HeightDisplay
        {
            get
            {
                RowCollection rows = g.Rows;
                int h = height < 0 ? rows.DefaultSize : height;
                if (rows.MinSize > 0 && h < rows.MinSize) { h = rows.MinSize; }
                if (rows.MaxSize > 0 && h > rows.MaxSize) { h = rows.MaxSize; }
                return h;
            }
            set { height = value; g.owner.OnLayoutChanged(); }
        }

        /// <summary>A style used for every cell of the row, over the column's.</summary>
        public CellStyle Style
        {
            get { return style; }
            set
            {
                // OwnerDrawCell handlers set it while painting: only a change repaints.
                if (style == value) { return; }
                style = value;
                g.NotifyChanged(GridChangedTypeEnum.RowSelected, index, -1, index, -1);
            }
        }

        /// <summary>In ListBox mode setting it goes through the selection like a Ctrl+click.</summary>
        public bool Selected
        {
            get { return selected; }
            set { g.owner.SetRowSelected(this, value); }
        }

        internal bool IsVisible { get { return HeightDisplay > 0; } }
        internal bool IsNode { get { return Node != null; } }

        /// <summary>Sets the selected flag; true when it changed. <paramref name="repaint"/> repaints the row.</summary>
        internal bool SetSelected(bool sel, bool repaint)
        {
            if (selected == sel) { return false; }
            selected = sel;
            g.Rows.SelectedChanged = true;
            if (repaint) { g.NotifyChanged(GridChangedTypeEnum.RowSelected, index, -1, index, -1); }
            return true;
        }
    }

    internal class Node
    {
        internal Row Row;
        internal Node Parent;
        internal int Level;
    }

    public class Column : RowCol
    {
        internal const int DefaultWidth = 100;
        internal int width = -1;
        internal bool Selected;
        private string caption = "";
        private bool visible = true;
        private CellStyle style;
        private IDictionary imageMap;
        private IDictionary dataMap;

        internal Column(GridHost grid) : base(grid) { }

        /// <summary>The bound property shown in the column; a name the items lack makes the column unbound.</summary>
        public string Name { get; set; } = "";

        public string Caption
        {
            get { return caption; }
            set { caption = value ?? ""; g.owner.Invalidate(); }
        }

        public int Width
        {
            get { return width < 0 ? DefaultWidth : width; }
            set { width = value; g.owner.OnLayoutChanged(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; g.owner.OnLayoutChanged(); }
        }

        public bool AllowEditing { get; set; } = true;

        public CellStyle Style
        {
            get
            {
                if (style == null) { style = new CellStyle("", g.owner.Styles.Normal); }
                return style;
            }
        }

        internal CellStyle StyleOrNull { get { return style; } }

        /// <summary>Maps cell values to images drawn in the cells.</summary>
        public IDictionary ImageMap
        {
            get { return imageMap; }
            set { imageMap = value; g.owner.Invalidate(); }
        }

        public bool ImageAndText { get; set; } = true;
        public ImageAlignEnum ImageAlign { get; set; }

        /// <summary>Maps cell values to the texts shown; editing offers the texts in a list.</summary>
        public IDictionary DataMap
        {
            get { return dataMap; }
            set { dataMap = value; g.owner.Invalidate(); }
        }
    }

    public abstract class RowColCollection : IEnumerable
    {
        internal GridHost g;
        internal List<RowCol> items = new List<RowCol>();
        internal int fixedCount;

        internal RowColCollection(GridHost grid) { g = grid; }

        internal abstract RowCol NewItem();

        public int Count
        {
            get { return items.Count; }
            set
            {
                if (items.Count > value) { items.RemoveRange(value, items.Count - value); }
                while (items.Count < value) { items.Add(NewItem()); }
                Renumber();
                g.owner.OnStructureChanged();
            }
        }

        public int Fixed
        {
            get { return fixedCount; }
            set { fixedCount = value; g.owner.OnStructureChanged(); }
        }

        internal RowCol this[int index] { get { return items[index]; } }

        internal void Renumber()
        {
            for (int i = 0; i < items.Count; i++) { items[i].index = i; }
        }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public class RowCollection : RowColCollection
    {
        /// <summary>Set when a row's selected flag may have changed, so Selected is rebuilt.</summary>
        internal bool SelectedChanged;
        private RowCollection selectedRows;

        internal RowCollection(GridHost grid) : base(grid) { fixedCount = 1; }

        // A detached list of rows (Selected, and the rows marked when a ListBox Shift range starts).
        private RowCollection(GridHost grid, List<RowCol> rows) : base(grid) { items = rows; }

        internal override RowCol NewItem() { return new Row(g); }

        public new Row this[int index] { get { return (Row)items[index]; } }

        public int DefaultSize { get; set; } = 18;
        public int MinSize { get; set; }
        public int MaxSize { get; set; }

        /// <summary>The rows whose Selected flag is set.</summary>
        public RowCollection Selected
        {
            get
            {
                if (SelectedChanged || selectedRows == null)
                {
                    selectedRows = new RowCollection(g, items.FindAll(r => ((Row)r).selected));
                    SelectedChanged = false;
                }
                return selectedRows;
            }
        }

        internal bool Contains(Row row) { return items.Contains(row); }
    }

    public class ColumnCollection : RowColCollection
    {
        internal ColumnCollection(GridHost grid) : base(grid) { }

        internal override RowCol NewItem() { return new Column(g); }

        public new Column this[int index] { get { return (Column)items[index]; } }

        /// <summary>The column of that Name, or Nothing.</summary>
        public Column this[string name]
        {
            get { return (Column)items.Find(c => ((Column)c).Name == name); }
        }
    }
}
