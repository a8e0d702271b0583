/*
 * xUnit tests that drive a C1FlexGrid bound through a BindingSource to a list of Item, reaching
 * its protected mouse, key and paint handlers through TestGrid. They check that edits reach the
 * items, that header clicks sort through BeforeSort, and how RowRange, Row and ListBox selections
 * follow keys and clicks. They also check that MultiRange calls throw outside that mode, and cover
 * row deletion, column resizing, double-click editing, ColumnInfo and StyleInfo parsing, and
 * owner-drawn row styles. Pixel positions follow the 18 px rows and column widths set up in Bound.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Win.FlexGrid;
using C1.Win.FlexGrid.Localization;
using Xunit;

public class FlexGridTests
{
    public class Item
    {
        public string Name { get; set; }
        public int Value { get; set; }
    }

    // Reaches the control's own mouse, key and paint handlers as Windows Forms calls them.
    class TestGrid : C1FlexGrid
    {
        public void Down(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        public void MoveTo(int x, int y) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x, y, 0)); }
        public void Up(int x, int y) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        public void DoubleClickAt(int x, int y) { OnMouseDoubleClick(new MouseEventArgs(MouseButtons.Left, 2, x, y, 0)); }
        public void Key(Keys k) { OnKeyDown(new KeyEventArgs(k)); }
        public void Type(char c) { OnKeyPress(new KeyPressEventArgs(c)); }
        public void PaintTo(Graphics g) { OnPaint(new PaintEventArgs(g, ClientRectangle)); }
    }

    static List<Item> Items(params string[] names)
    {
        // Each item's Value is its index in the list, so "b" has Value 1.
        return names.Select((n, i) => new Item { Name = n, Value = i }).ToList();
    }

    // Rows are 18 px, the header is row 0; columns: Name 80 px, Value 60 px, an unbound Note 50 px.
    static TestGrid Bound(List<Item> items, out BindingSource bs, SelectionModeEnum mode = SelectionModeEnum.RowRange)
    {
        bs = new BindingSource();
        TestGrid grid = new TestGrid { Size = new Size(400, 300), BorderStyle = C1.Win.FlexGrid.Util.BaseControls.BorderStyleEnum.None };
        // Binding and columns are set between BeginInit and EndInit, and the list is handed to the
        // BindingSource only after the grid is bound to it.
        grid.BeginInit();
        grid.AutoGenerateColumns = false;
        grid.ColumnInfo = "Name:Nome:80|Value:Valore:60|Note:Nota:50";
        grid.SelectionMode = mode;
        grid.DataSource = bs;
        grid.EndInit();
        bs.DataSource = items;
        return grid;
    }

    static int[] SelectedRows(C1FlexGrid grid)
    {
        // Turns the selected rows into their indexes in the grid, where row 0 is the header.
        return grid.Rows.Selected.Cast<Row>().Select(r => grid.Rows.Cast<Row>().ToList().IndexOf(r)).ToArray();
    }

    [Fact]
    public void BoundListShowsItsRowsAndAnEditReachesTheItem()
    {
        List<Item> items = Items("a", "b", "c");
        BindingSource bs;
        TestGrid grid = Bound(items, out bs);
        var edits = new List<int>();
        object unboundSet = null;
        grid.AfterEdit += (s, e) => edits.Add(e.Col);
        grid.GetUnboundValue += (s, e) => e.Value = "note " + ((Item)grid.Rows[e.Row].DataSource).Name;
        grid.SetUnboundValue += (s, e) => unboundSet = e.Value;

        // Three items plus the header row; grid row 2 holds items[1], and column 2 is the unbound
        // Note, filled by GetUnboundValue.
        Assert.Equal(4, grid.Rows.Count);
        Assert.Same(items[1], grid.Rows[2].DataSource);
        Assert.Equal("note c", grid.GetCellValue(3, 2));
        Assert.Equal(1, grid.Row);

        grid.Select(2, 1);
        // Typing opens the editor with "7" as its text; committing converts it to the int
        // property.
        grid.Type('7');
        grid.FinishEditing();
        Assert.Equal(7, items[1].Value);

        // Text that doesn't convert to the property's type is dropped.
        grid.Type('x');
        grid.FinishEditing();
        Assert.Equal(7, items[1].Value);

        // F2 opens the unbound cell with its current text, so committing hands "note c" to
        // SetUnboundValue.
        grid.Select(3, 2);
        grid.Key(Keys.F2);
        grid.FinishEditing();
        Assert.Equal("note c", unboundSet);
        // AfterEdit fired for the two commits that converted, not for the dropped one.
        Assert.Equal(new[] { 1, 2 }, edits.ToArray());

        items.Add(new Item { Name = "d" });
        bs.ResetBindings(false);
        Assert.Equal(5, grid.Rows.Count);
        Assert.Equal("d", grid.GetCellValue(4, 0));
    }

    [Fact]
    public void HeaderClickRaisesBeforeSortWhichCanCancel()
    {
        List<Item> items = Items("c", "a", "b");
        BindingSource bs;
        TestGrid grid = Bound(items, out bs);
        var after = new List<SortFlags>();
        grid.BeforeSort += (s, e) =>
        {
            if (e.Col == 1) { e.Cancel = true; return; }
            items.Sort((x, y) => e.Order == SortFlags.Ascending ? string.CompareOrdinal(x.Name, y.Name) : string.CompareOrdinal(y.Name, x.Name));
            bs.ResetBindings(false);
        };
        grid.AfterSort += (s, e) => { after.Add(e.Order); grid.ShowSortAt(e.Order, e.Col); };

        // (10, 5) is in header row 0 over column 0, which spans x 0..79: the first click sorts
        // ascending, the second descending.
        grid.Down(10, 5);
        Assert.Equal("a", ((Item)grid.Rows[1].DataSource).Name);
        grid.Down(10, 5);
        Assert.Equal("c", ((Item)grid.Rows[1].DataSource).Name);
        Assert.Equal(new[] { SortFlags.Ascending, SortFlags.Descending }, after.ToArray());

        // x 100 is in column 1, where BeforeSort cancels, so no AfterSort runs and the order
        // stays.
        grid.Down(100, 5);
        Assert.Equal(2, after.Count);
        Assert.Equal("c", ((Item)grid.Rows[1].DataSource).Name);
    }

    [Fact]
    public void RowRangeSelectionGivesTheRowsTheFormsRead()
    {
        BindingSource bs;
        TestGrid grid = Bound(Items("a", "b", "c", "d", "e"), out bs);
        int changes = 0;
        grid.SelChange += (s, e) => changes++;

        // Row sets the anchor and RowSel the far end, selecting rows 2 to 4.
        grid.Row = 2;
        grid.RowSel = 4;
        Assert.True(grid.Selection.IsValid);
        Assert.Equal(2, grid.Selection.TopRow);
        Assert.Equal(4, grid.Selection.BottomRow);
        Assert.Equal(new[] { 2, 3, 4 }, SelectedRows(grid));

        // Shift+Up moves the far end; a click on row 1 (y 18..35) starts again there.
        grid.Key(Keys.Up | Keys.Shift);
        Assert.Equal(new[] { 2, 3 }, SelectedRows(grid));
        grid.Down(10, 20);
        Assert.Equal(new[] { 1 }, SelectedRows(grid));
        Assert.True(grid.Selection.ContainsRow(1));
        // One SelChange for each of the four selection changes above.
        Assert.Equal(4, changes);

        // Row mode keeps one row: Shift+Down moves it.
        grid.SelectionMode = SelectionModeEnum.Row;
        grid.Key(Keys.Down | Keys.Shift);
        Assert.Equal(2, grid.Selection.TopRow);
        Assert.Equal(2, grid.Selection.BottomRow);

        // An empty list leaves no valid selection.
        bs.DataSource = new List<Item>();
        Assert.False(grid.Selection.IsValid);
        Assert.True(grid.Selection.TopRow < 0);
    }

    [Fact]
    public void ListBoxCtrlAndShiftClicksMarkRows()
    {
        BindingSource bs;
        TestGrid grid = Bound(Items("a", "b", "c", "d", "e", "f"), out bs, SelectionModeEnum.ListBox);

        // Ctrl adds row 3 to row 1; Shift then marks 3 through 5 from the Ctrl-clicked anchor and
        // keeps row 1.
        grid.ClickCell(1, 0, Keys.None);
        grid.ClickCell(3, 0, Keys.Control);
        Assert.Equal(new[] { 1, 3 }, SelectedRows(grid));
        grid.ClickCell(5, 0, Keys.Shift);
        Assert.Equal(new[] { 1, 3, 4, 5 }, SelectedRows(grid));
        // Shrinking the Shift range gives row 5 its state from before the range.
        grid.ClickCell(4, 0, Keys.Shift);
        Assert.Equal(new[] { 1, 3, 4 }, SelectedRows(grid));
        // A row added after the Shift range leaves the range's end where it was.
        grid.Rows.Count++;
        Assert.Equal(4, grid.RowSel);

        // Setting Selected acts like a Ctrl+click: row 6 joins the others and becomes the cursor
        // row.
        grid.Rows[6].Selected = true;
        Assert.Equal(new[] { 1, 3, 4, 6 }, SelectedRows(grid));
        Assert.Equal(6, grid.Row);
        grid.Rows[1].Selected = false;
        Assert.Equal(new[] { 3, 4, 6 }, SelectedRows(grid));

        // A plain click clears the other marks.
        grid.ClickCell(2, 0, Keys.None);
        Assert.Equal(new[] { 2 }, SelectedRows(grid));

        // A press cancelled in BeforeMouseDown leaves the selection alone.
        grid.BeforeMouseDown += (s, e) => e.Cancel = grid.Rows[grid.MouseRow].Selected;
        // Row 2, at y 41, is selected, so that press is cancelled; row 4, at y 77, is not, so that
        // click selects it alone.
        grid.Down(10, 2 * 18 + 5);
        grid.Down(10, 4 * 18 + 5);
        Assert.Equal(new[] { 4 }, SelectedRows(grid));
    }

    [Fact]
    public void MultiRangeCallsOutsideMultiRangeModeThrow()
    {
        BindingSource bs;
        TestGrid grid = Bound(Items("a", "b", "c", "d"), out bs);
        var ranges = new List<CellRange> { new CellRange(grid.Grid, 1, 0), new CellRange(grid.Grid, 3, 0) };

        // Outside MultiRange both calls throw InvalidOperationException, the first with the text
        // from Strings.Errors.
        var ex = Assert.Throws<InvalidOperationException>(() => grid.sm.SelectRanges(grid, ranges, false, false));
        Assert.Equal(Strings.Errors.SelectionModeIsNotMultiRange, ex.Message);
        Assert.Throws<InvalidOperationException>(() => grid.sm.AddCurrentRange());

        grid.SelectionMode = SelectionModeEnum.MultiRange;
        grid.sm.SelectRanges(grid, ranges, false, false);
        Assert.True(grid.sm.ContainsCell(1, 0));
        Assert.False(grid.sm.ContainsCell(2, 0));
        Assert.True(grid.sm.ContainsCell(3, 0));
        // Row 9 lies past the five rows, so the range is refused with IndexOutOfRangeException.
        Assert.Throws<IndexOutOfRangeException>(() => grid.sm.SelectRanges(grid, new[] { new CellRange(grid.Grid, 9, 0) }, false, false));
    }

    [Fact]
    public void DeleteKeyRemovesTheSelectedRowsFromTheList()
    {
        List<Item> items = Items("a", "b", "c");
        BindingSource bs;
        TestGrid grid = Bound(items, out bs);
        var deleted = new List<int>();
        grid.AfterDeleteRow += (s, e) => deleted.Add(e.Row);

        grid.Select(2, 0);
        // Without AllowDelete the Delete key removes nothing.
        grid.Key(Keys.Delete);
        Assert.Equal(3, items.Count);

        grid.AllowDelete = true;
        grid.Row = 2;
        grid.RowSel = 3;
        grid.Key(Keys.Delete);
        Assert.Equal(new[] { "a" }, items.Select(i => i.Name).ToArray());
        // Rows 2 and 3 go, reported bottom first; the header and "a" are left.
        Assert.Equal(new[] { 3, 2 }, deleted.ToArray());
        Assert.Equal(2, grid.Rows.Count);
    }

    [Fact]
    public void DraggingAHeaderEdgeResizesTheColumn()
    {
        BindingSource bs;
        TestGrid grid = Bound(Items("a"), out bs);
        var events = new List<string>();
        grid.BeforeResizeColumn += (s, e) => events.Add("before " + e.Col);
        grid.AfterResizeColumn += (s, e) => events.Add("after " + e.Col);

        // x 78 is two pixels inside column 0's right edge at 80, in the header, which hit-tests as
        // a resize handle.
        Assert.Equal(HitTestTypeEnum.ColumnResize, grid.HitTest(78, 5).Type);
        grid.Down(78, 5);
        grid.MoveTo(98, 5);
        grid.Up(98, 5);
        // Dragging the edge 20 px to the right makes the 80 px column 100 px wide.
        Assert.Equal(100, grid.Cols[0].Width);
        Assert.Equal(new[] { "before 0", "after 0" }, events.ToArray());
        // Column 1 now starts at x 100, so x 105 in row 1 hits a cell of column 1.
        Assert.Equal(HitTestTypeEnum.Cell, grid.HitTest(105, 20).Type);
        Assert.Equal(1, grid.HitTest(105, 20).Column);
    }

    [Fact]
    public void DoubleClickEditsUnlessBeforeDoubleClickCancels()
    {
        BindingSource bs;
        TestGrid grid = Bound(Items("a", "b"), out bs);
        bool cancel = true;
        grid.BeforeDoubleClick += (s, e) => e.Cancel = cancel;

        // (10, 20) is row 1, column 0: first the handler cancels, then the column forbids editing;
        // x 100 is column 1, which opens the editor.
        grid.DoubleClickAt(10, 20);
        Assert.False(grid.Grid.Editor.IsEditing);
        cancel = false;
        grid.Cols[0].AllowEditing = false;
        grid.DoubleClickAt(10, 20);
        Assert.False(grid.Grid.Editor.IsEditing);
        grid.DoubleClickAt(100, 20);
        Assert.True(grid.Grid.Editor.IsEditing);
    }

    [Fact]
    public void ColumnAndStyleInfoSetColumnsAndNamedStyles()
    {
        TestGrid grid = new TestGrid { Size = new Size(300, 120), BorderStyle = C1.Win.FlexGrid.Util.BaseControls.BorderStyleEnum.None };
        // Fixed=1 makes one fixed column, and the other fields run
        // Name:Caption:Width:Visible:AllowEditing, with blanks keeping the default: a nameless 20
        // px column comes first, Value is hidden and Note can't be edited.
        grid.ColumnInfo = "Fixed=1|::20|Name:Nome:70|Value:Valore::False|Note:Nota:40:True:False";
        grid.StyleInfo = "Managed:BackColor=#E0FFE0;Font=Tahoma, 8.25pt, style=Bold|EmptyArea:BackColor=White";
        Assert.Equal(4, grid.Cols.Count);
        Assert.Equal(1, grid.Cols.Fixed);
        Assert.Equal("Valore", grid.Cols["Value"].Caption);
        Assert.False(grid.Cols[2].Visible);
        Assert.False(grid.Cols["Note"].AllowEditing);
        Assert.Equal(Color.FromArgb(0xE0, 0xFF, 0xE0).ToArgb(), grid.Styles["Managed"].BackColor.ToArgb());
        Assert.True(grid.Styles["Managed"].Font.Bold);
        // Managed leaves ForeColor unset, so it comes from Normal.
        Assert.Equal(grid.Styles.Normal.ForeColor, grid.Styles["Managed"].ForeColor);
        Assert.Null(grid.Styles["Other"]);
        // An unknown property name is refused with FormatException.
        Assert.Throws<FormatException>(() => grid.StyleInfo = "Managed:Border=1");
    }

    [Fact]
    public void OwnerDrawCellCanGiveARowANamedStyle()
    {
        BindingSource bs;
        TestGrid grid = Bound(Items("a", "managed", "c"), out bs, SelectionModeEnum.Row);
        grid.StyleInfo = "Managed:BackColor=#E0FFE0";
        grid.DrawMode = DrawModeEnum.OwnerDraw;
        var cells = new HashSet<string>();
        grid.OwnerDrawCell += (s, e) =>
        {
            cells.Add(e.Row + "," + e.Col);
            // Row 2 shows items[1], "managed"; the style set here is used when that row's cells
            // are drawn.
            if (e.Row >= grid.Rows.Fixed && ((Item)grid.Rows[e.Row].DataSource).Name == "managed") { grid.Rows[e.Row].Style = grid.Styles["Managed"]; }
        };
        grid.Select(3, 0);

        using (Bitmap bmp = new Bitmap(grid.Width, grid.Height))
        {
            using (Graphics g = Graphics.FromImage(bmp)) { grid.PaintTo(g); }
            Assert.Contains("2,1", cells);
            // x 75 lies in column 0 and y is each row's middle: row 2 has the Managed back color,
            // the selected row 3 Highlight, and row 1 Normal.
            Assert.Equal(Color.FromArgb(0xE0, 0xFF, 0xE0).ToArgb(), bmp.GetPixel(75, 2 * 18 + 9).ToArgb());
            Assert.Equal(grid.Styles.Highlight.BackColor.ToArgb(), bmp.GetPixel(75, 3 * 18 + 9).ToArgb());
            Assert.Equal(grid.Styles.Normal.BackColor.ToArgb(), bmp.GetPixel(75, 1 * 18 + 9).ToArgb());
        }
    }
}
