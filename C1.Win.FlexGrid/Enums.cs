/*
 * Declares the grid's option enums, the argument classes passed to its events, the result of a hit
 * test and the texts of its selection errors. A handler stops an action by setting Cancel to true,
 * and supplies an unbound cell's value by setting Value.
 */
using System;
using System.Windows.Forms;

namespace C1.Win.FlexGrid
{
    public enum SelectionModeEnum { Default, Cell, CellRange, Row, RowRange, Column, ColumnRange, ListBox, CheckBox, MultiRange }
    public enum AllowDraggingEnum { None }
    /// <summary>Both resizes columns like Columns: this grid has no row resizing.</summary>
    public enum AllowResizingEnum { None, Columns, Both }
    public enum AllowSortingEnum { None, SingleColumn }
    public enum DrawModeEnum { Normal, OwnerDraw }
    public enum DropModeEnum { None, Manual }
    public enum FocusRectEnum { None, Light, Solid, Heavy }
    public enum KeyActionEnum { None, MoveDown, MoveAcrossOut }
    public enum VisualStyle { Custom, Office2010Blue }
    [Flags]
    public enum TreeStyleFlags { None = 0, Lines = 1 }
    /// <summary>
    /// SortFlags is a flag set: Ascending is 1 and Descending is 2, so a value can carry either
    /// bit.
    /// </summary>
    [Flags]
    public enum SortFlags { None = 0, Ascending = 1, Descending = 2 }
    public enum ImageAlignEnum { LeftCenter, CenterCenter }
    public enum HitTestTypeEnum { None, Cell, ColumnHeader, ColumnResize }

    /// <summary>
    /// Kinds of change the model reports to the control through GridHost.NotifyChanged; the
    /// overload without a range passes -1 for every index.
    /// </summary>
    internal enum GridChangedTypeEnum { RepaintGrid, BeforeSelChange, AfterSelChange, RepaintRange, RowSelected, Update }
    internal enum MarqueeBorderMode { None, CellRange }
    internal enum bb { h, i, j, k }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class SortColEventArgs : EventArgs
    {
        public SortColEventArgs(int col, SortFlags order) { Col = col; Order = order; }
        public int Col { get; }
        public SortFlags Order { get; }
        public bool Cancel { get; set; }
    }

    /// <summary>
    /// Carries the button and client coordinates of a press before the grid acts on it; setting
    /// Cancel to true leaves the press unhandled, as the ListBox test shows.
    /// </summary>
    public class BeforeMouseDownEventArgs : EventArgs
    {
        public BeforeMouseDownEventArgs(MouseButtons button, int x, int y) { Button = button; X = x; Y = y; }
        public MouseButtons Button { get; }
        public int X { get; }
        public int Y { get; }
        public bool Cancel { get; set; }
    }

    public class UnboundValueEventArgs : EventArgs
    {
        public UnboundValueEventArgs(int row, int col, object value) { Row = row; Col = col; Value = value; }
        public int Row { get; }
        public int Col { get; }
        /// <summary>
        /// Settable so a GetUnboundValue handler can supply the cell's value; for SetUnboundValue
        /// it carries the value being written.
        /// </summary>
        public object Value { get; set; }
    }

    /// <summary>Raised before a cell is drawn when DrawMode is OwnerDraw; a style set on the row or column here is used for the cell.</summary>
    public class OwnerDrawCellEventArgs : EventArgs
    {
        public OwnerDrawCellEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
    }

    public class HitTestInfo
    {
        /// <summary>
        /// The internal constructor means only code in this assembly builds one.
        /// </summary>
        internal HitTestInfo(HitTestTypeEnum type, int row, int column) { Type = type; Row = row; Column = column; }
        public HitTestTypeEnum Type { get; }
        public int Row { get; }
        public int Column { get; }
    }
}

namespace C1.Win.FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Light3D }
}

namespace C1.Win.FlexGrid.Localization
{
    internal static class Strings
    {
        internal static class Errors
        {
            /// <summary>
            /// Exposed as properties so callers read the text at use; the tests compare an
            /// exception's Message to it.
            /// </summary>
            internal static string SelectionModeIsNotMultiRange { get { return "SelectionMode is not MultiRange."; } }
            internal static string InvalidSelectParam { get { return "Invalid row or column index in the selection."; } }
        }
    }
}
