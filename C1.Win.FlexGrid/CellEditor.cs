/*
 * Edits one grid cell in place: Start picks a drop-down list when the column has a DataMap or the
 * cell's type is an enum, otherwise a borderless TextBox, and lays it over the cell's rectangle.
 * Both controls are made on first use and then reused, kept hidden while idle. Finish reads the
 * editor's value, hides it and writes the converted value back through the grid. Enter, Escape,
 * losing focus and CursorMoved all end up in Finish. The row and col fields hold the edited cell
 * from Start until Finish.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace C1.Win.FlexGrid
{
    /// <summary>
    /// In-place editing: a TextBox, or a drop-down list for DataMap and enum columns, laid over the cell.
    /// </summary>
    internal class CellEditor
    {
        private readonly C1FlexGridBase grid;
        private TextBox text;
        private ComboBox list;
        private Control active;
        /// <summary>
        /// Parallel to the list's items: item i shows the formatted text of keys[i], so Finish maps
        /// the chosen index back to the real value.
        /// </summary>
        private readonly List<object> keys = new List<object>();
        private int row = -1, col = -1;

        internal CellEditor(C1FlexGridBase grid) { this.grid = grid; }

        internal bool IsEditing { get { return active != null; } }

        /// <summary>Opens the editor on a cell; <paramref name="first"/> is a typed character that replaces the text.</summary>
        internal void Start(int r, int c, char? first)
        {
            // If FinishEditing returns false or CanEdit refuses the cell, no editor opens.
            if (!grid.FinishEditing() || !grid.CanEdit(r, c)) { return; }
            grid.ShowCell(r, c);
            row = r;
            col = c;
            object value = grid.GetCellValue(r, c);
            Column column = grid.Cols[c];
            Type type = grid.GetValueType(r, c);
            keys.Clear();
            if (column.DataMap != null)
            {
                foreach (DictionaryEntry e in column.DataMap) { keys.Add(e.Key); }
            }
            else if (type != null && type.IsEnum)
            {
                foreach (object e in Enum.GetValues(type)) { keys.Add(e); }
            }
            if (keys.Count > 0)
            {
                if (list == null) { list = Create(new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }); }
                list.Items.Clear();
                foreach (object key in keys) { list.Items.Add(grid.FormatValue(column, key)); }
                // IndexOf gives -1 when the current value is not among the keys, which leaves the
                // list with no selection.
                list.SelectedIndex = keys.IndexOf(value);
                active = list;
            }
            else
            {
                if (text == null) { text = Create(new TextBox { BorderStyle = BorderStyle.None }); }
                // A typed character replaces the text and puts the caret after it; otherwise the
                // formatted value is shown fully selected.
                text.Text = first.HasValue ? first.Value.ToString() : grid.FormatValue(column, value);
                text.SelectionStart = first.HasValue ? text.Text.Length : 0;
                text.SelectionLength = first.HasValue ? 0 : text.Text.Length;
                active = text;
            }
            active.Font = grid.Font;
            active.Bounds = grid.GetCellRect(r, c);
            active.Visible = true;
            active.Focus();
        }

        private T Create<T>(T editor) where T : Control
        {
            editor.Visible = false;
            editor.KeyDown += Editor_KeyDown;
            // Losing focus commits, as Enter does.
            editor.Leave += (s, e) => Finish(true);
            grid.Controls.Add(editor);
            return editor;
        }

        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Escape)
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
                // Enter commits and Escape discards; focus returns to the grid either way.
                Finish(e.KeyCode == Keys.Enter);
                grid.Focus();
            }
        }

        /// <summary>Closes the editor, writing the value when <paramref name="commit"/>. An entry that doesn't convert is dropped.</summary>
        internal void Finish(bool commit)
        {
            Control editor = active;
            if (editor == null) { return; }
            // Cleared before hiding and refocusing, so a Leave raised by those steps calls Finish
            // again, finds no active editor and returns.
            active = null;
            object value = editor == list ? (list.SelectedIndex < 0 ? null : keys[list.SelectedIndex]) : (object)text.Text;
            bool hadFocus = editor.ContainsFocus;
            editor.Visible = false;
            if (hadFocus) { grid.Focus(); }
            // A list with nothing chosen writes nothing.
            if (!commit || (editor == list && list.SelectedIndex < 0)) { return; }
            object converted;
            try
            {
                converted = grid.ConvertForCell(row, col, value);
            }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is ArgumentException || ex is OverflowException || ex.InnerException is FormatException)
            {
                return;
            }
            grid.SetCellValue(row, col, converted);
        }

        /// <summary>The cursor moved to (r, c): an editor open on another cell is closed.</summary>
        internal void CursorMoved(int r, int c)
        {
            if (active != null && (r != row || c != col)) { Finish(true); }
        }
    }
}
