// Stand-in for the Infragistics WinForms controls: UltraGrid on the WinForms DataGridView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Infragistics.Win.UltraWinDataSource;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Mimics the grid's object model on top of a WinForms DataGridView. The layout, band, column,
    /// row and cell classes are thin wrappers that read and write the underlying DataGridView
    /// objects. Each wrapper is cached per DataGridView object in a weak table, so the same wrapper
    /// comes back each time. UltraGrid applies the Override settings to DataGridView properties and
    /// turns DataGridView events into the grid's events.
    /// </summary>
    public enum AllowAddNew { Default, No, Yes, TemplateOnBottom, TemplateOnTop, FixedAddRowOnTop, FixedAddRowOnBottom }
    public enum AllowColMoving { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowMultiCellOperation { Default = 0, None = 1, Copy = 2, Cut = 6, Delete = 8, Paste = 16, Undo = 32, Redo = 64, CopyWithHeaders = 128, All = 255 }
    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
    public enum CellClickAction { Default, Edit, RowSelect, CellSelect, EditAndSelectText }
    public enum EmptyRowStyle { AlignWithDataRows, ExtendFirstCell, HideRowSelector, PrefixWithEmptyCell, ExtendRowSelector }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum InvalidValueBehavior { Default, RetainValueAndFocus, RevertValue, RevertValueAndRetainFocus }
    public enum RowSelectorNumberStyle { Default, None, DataRowIndex, RowIndex, VisibleIndex, ListIndex }
    public enum RowSizing { Default, Fixed, Free, Sychronized, AutoFixed, AutoFree }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ScrollStyle { Deferred, Immediate }
    public enum SelectType { Default, None, Single, Extended, SingleAutoDrag, ExtendedAutoDrag }
    public enum ViewStyleBand { Vertical, Horizontal, OutlookGroupBy }
    public enum RowLayoutStyle { None, ColumnLayout, GroupLayout }
    public enum GridExportFileFormat { PDF, XPS }
    [Flags] public enum UltraGridState { Cell = 1, InEdit = 2, Row = 4, HasEdit = 8, RowDirty = 16 }
    public enum UltraGridAction
    {
        AboveCell, BelowCell, NextCell, PrevCell, NextRowFirstCell, PrevRowFirstCell, EnterEditMode, ExitEditMode,
        Copy, Cut, Paste, PasteCells, DeleteCells, Undo, Redo
    }

    public class EmptyRowSettings { public EmptyRowStyle Style { get; set; } }
    public class GroupByBox { public bool Hidden { get; set; } }

    /// <summary>
    /// Only AllowAddNew, AllowDelete, SelectTypeRow, CellClickAction and the back colour of
    /// RowAlternateAppearance reach the DataGridView, through ApplyLayout. The other settings are
    /// stored and ignored here, so header sorting, column moving and the multi-cell operation
    /// limits have no effect, unlike the library, where they shape the grid's behaviour.
    /// </summary>
    public class UltraGridOverride
    {
        public AllowAddNew AllowAddNew { get; set; }
        public DefaultableBoolean AllowDelete { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSwapping AllowColSwapping { get; set; }
        public AllowMultiCellOperation AllowMultiCellOperations { get; set; }
        public Infragistics.Win.Layout.GridBagLayoutAllowMoving AllowRowLayoutColMoving { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public InvalidValueBehavior InvalidValueBehavior { get; set; }
        public Appearance RowAlternateAppearance { get; set; } = new Appearance();
        public RowSelectorNumberStyle RowSelectorNumberStyle { get; set; }
        public HeaderStyle RowSelectorStyle { get; set; }
        public RowSizing RowSizing { get; set; }
        public SelectType SelectTypeCol { get; set; }
        public SelectType SelectTypeRow { get; set; }
    }

    public class UltraGridLayout
    {
        readonly UltraGrid grid;
        internal UltraGridLayout(UltraGrid grid)
        {
            this.grid = grid;
            Bands = new BandsCollection(grid);
            UIElement = new UIElement { HitTest = grid.HitTestElement };
        }
        public BandsCollection Bands { get; }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public AutoFitStyle AutoFitStyle { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public DefaultableBoolean CaptionVisible { get; set; }
        public EmptyRowSettings EmptyRowSettings { get; } = new EmptyRowSettings();
        public GroupByBox GroupByBox { get; } = new GroupByBox();
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
        public Color SelectionOverlayBorderColor { get; set; }
        public int SelectionOverlayBorderThickness { get; set; }
        public Color SelectionOverlayColor { get; set; }
        public UIElement UIElement { get; }
    }

    public class BandsCollection
    {
        readonly UltraGridBand band;
        internal BandsCollection(UltraGrid grid) { band = new UltraGridBand(grid); }
        /// <summary>
        /// Count is fixed at one and any index but zero throws, so this stub has no child bands for
        /// related data, unlike the library, which adds a band for each level of a hierarchical
        /// source.
        /// </summary>
        public int Count => 1;
        public UltraGridBand this[int index] => index == 0 ? band : throw new ArgumentOutOfRangeException(nameof(index));
    }

    public class UltraGridBand
    {
        readonly UltraGrid grid;
        internal UltraGridBand(UltraGrid grid) { this.grid = grid; Columns = new ColumnsCollection(grid); Groups = new GroupsCollection(grid); }
        public ColumnsCollection Columns { get; }
        public GroupsCollection Groups { get; }
        public RowLayoutStyle RowLayoutStyle { get; set; }
    }

    public class UltraGridGroup
    {
        readonly UltraGrid grid;
        bool hidden;
        internal UltraGridGroup(UltraGrid grid, string key, string caption) { this.grid = grid; Key = key; Header = new GroupHeader { Caption = caption }; }
        public string Key { get; }
        public GroupHeader Header { get; }
        public bool Hidden
        {
            get => hidden;
            set
            {
                hidden = value;
                foreach (UltraGridColumn c in grid.DisplayLayout.Bands[0].Columns)
                    if (c.RowLayoutColumnInfo.ParentGroup == this) c.Hidden = value;
            }
        }
    }
    public class GroupHeader { public string Caption { get; set; } }

    public class GroupsCollection
    {
        readonly UltraGrid grid;
        readonly List<UltraGridGroup> list = new List<UltraGridGroup>();
        internal GroupsCollection(UltraGrid grid) { this.grid = grid; }
        public int Count => list.Count;
        public UltraGridGroup this[int index] => list[index];
        public UltraGridGroup this[string key] => list.First(g => g.Key == key);
        public UltraGridGroup Add(string key, string caption) { var g = new UltraGridGroup(grid, key, caption); list.Add(g); return g; }
    }

    public class RowLayoutColumnInfo { public UltraGridGroup ParentGroup { get; set; } }

    public class ColumnHeader
    {
        readonly UltraGridColumn column;
        internal ColumnHeader(UltraGridColumn column) { this.column = column; }
        public UltraGridColumn Column => column;
        public string Caption { get => column.Col.HeaderText; set => column.Col.HeaderText = value; }
        public Appearance Appearance { get; } = new Appearance();
        public int VisiblePosition { get => column.Col.DisplayIndex; set { if (column.Col.DataGridView != null) column.Col.DisplayIndex = Math.Min(value, column.Col.DataGridView.Columns.Count - 1); } }
    }

    public class UltraGridColumn
    {
        internal readonly DataGridViewColumn Col;
        static readonly ConditionalWeakTable<DataGridViewColumn, UltraGridColumn> map = new ConditionalWeakTable<DataGridViewColumn, UltraGridColumn>();
        UltraGridColumn(DataGridViewColumn col) { Col = col; Header = new ColumnHeader(this); }
        internal static UltraGridColumn Of(DataGridViewColumn c) => c == null ? null : map.GetValue(c, x => new UltraGridColumn(x));
        public string Key => Col.Name;
        public int Index => Col.Index;
        public ColumnHeader Header { get; }
        public object Tag { get; set; }
        public bool Hidden { get => !Col.Visible; set => Col.Visible = !value; }
        public int Width { get => Col.Width; set => Col.Width = value; }
        public RowLayoutColumnInfo RowLayoutColumnInfo { get; } = new RowLayoutColumnInfo();
        public void PerformAutoResize() => Col.DataGridView?.AutoResizeColumn(Col.Index);
    }

    public class ColumnsCollection : IEnumerable
    {
        readonly UltraGrid grid;
        internal ColumnsCollection(UltraGrid grid) { this.grid = grid; }
        public int Count { get { grid.EnsureColumns(); return grid.Columns.Count; } }
        public UltraGridColumn this[int index] { get { grid.EnsureColumns(); return UltraGridColumn.Of(grid.Columns[index]); } }
        public UltraGridColumn this[string key]
        {
            get { grid.EnsureColumns(); return UltraGridColumn.Of(grid.Columns[key]) ?? throw new ArgumentException("Key not found: " + key); }
        }
        public IEnumerator GetEnumerator() { grid.EnsureColumns(); foreach (DataGridViewColumn c in grid.Columns) yield return UltraGridColumn.Of(c); }
    }

    public class UltraGridCell
    {
        internal readonly DataGridViewCell Cell;
        static readonly ConditionalWeakTable<DataGridViewCell, UltraGridCell> map = new ConditionalWeakTable<DataGridViewCell, UltraGridCell>();
        UltraGridCell(DataGridViewCell cell) { Cell = cell; }
        internal static UltraGridCell Of(DataGridViewCell c) => c == null ? null : map.GetValue(c, x => new UltraGridCell(x));
        public UltraGridRow Row => UltraGridRow.Of(Cell.OwningRow);
        public UltraGridColumn Column => UltraGridColumn.Of(Cell.OwningColumn);
        public object Value { get => Cell.Value; set => Cell.Value = value ?? DBNull.Value; }
        public string Text => IsInEditMode ? Cell.DataGridView.EditingControl?.Text ?? "" : Convert.ToString(Cell.FormattedValue);
        public bool IsInEditMode => Cell.IsInEditMode;
        public bool Selected { get => Cell.Selected; set => Cell.Selected = value; }
        TextBoxBase Editor => Cell.DataGridView?.EditingControl as TextBoxBase;
        public int SelStart { get => Editor?.SelectionStart ?? 0; set { if (Editor != null) Editor.SelectionStart = value; } }
        public int SelLength { get => Editor?.SelectionLength ?? 0; set { if (Editor != null) Editor.SelectionLength = value; } }
        public void Activate() => Cell.DataGridView.CurrentCell = Cell;
    }

    public class CellsCollection
    {
        readonly DataGridViewRow row;
        internal CellsCollection(DataGridViewRow row) { this.row = row; }
        public int Count => row.Cells.Count;
        public UltraGridCell this[int index] => UltraGridCell.Of(row.Cells[index]);
        public UltraGridCell this[string key] => UltraGridCell.Of(row.Cells[key]);
        public UltraGridCell this[UltraGridColumn column] => UltraGridCell.Of(row.Cells[column.Index]);
    }

    public class UltraGridRow
    {
        internal readonly DataGridViewRow Row;
        static readonly ConditionalWeakTable<DataGridViewRow, UltraGridRow> map = new ConditionalWeakTable<DataGridViewRow, UltraGridRow>();
        UltraGridRow(DataGridViewRow row) { Row = row; Cells = new CellsCollection(row); }
        internal static UltraGridRow Of(DataGridViewRow r) => r == null ? null : map.GetValue(r, x => new UltraGridRow(x));
        public int Index => Row.Index;
        public CellsCollection Cells { get; }
        public object Tag { get => Row.Tag; set => Row.Tag = value; }
        public bool Selected { get => Row.Selected; set => Row.Selected = value; }
        public bool Activated { get => Row.DataGridView?.CurrentRow == Row; set { if (value) Activate(); } }
        public void Activate()
        {
            var g = Row.DataGridView;
            var cell = Row.Cells.Cast<DataGridViewCell>().FirstOrDefault(c => c.Visible);
            if (g != null && cell != null) g.CurrentCell = cell;
        }
    }

    public class RowsCollection : IEnumerable
    {
        readonly UltraGrid grid;
        internal RowsCollection(UltraGrid grid) { this.grid = grid; }
        IEnumerable<DataGridViewRow> Data => grid.BaseRows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow);
        public int Count => grid.BaseRows.Count - (grid.AllowUserToAddRows ? 1 : 0);
        public UltraGridRow this[int index] => UltraGridRow.Of(grid.BaseRows[index]);
        public IEnumerator GetEnumerator() => Data.Select(UltraGridRow.Of).GetEnumerator();
    }

    public class SelectedRowsCollection : IEnumerable
    {
        readonly UltraGrid grid;
        internal SelectedRowsCollection(UltraGrid grid) { this.grid = grid; }
        List<DataGridViewRow> Sorted => grid.SelectedRows.Cast<DataGridViewRow>().OrderBy(r => r.Index).ToList();
        public int Count => grid.SelectedRows.Count;
        public UltraGridRow this[int index] => UltraGridRow.Of(Sorted[index]);
        public void Add(UltraGridRow row) => row.Selected = true;
        public void Clear() { foreach (DataGridViewRow r in grid.SelectedRows) r.Selected = false; }
        public IEnumerator GetEnumerator() => Sorted.Select(UltraGridRow.Of).GetEnumerator();
    }

    public class SelectedCellsCollection : IEnumerable
    {
        readonly UltraGrid grid;
        internal SelectedCellsCollection(UltraGrid grid) { this.grid = grid; }
        List<DataGridViewCell> Sorted => grid.SelectedCells.Cast<DataGridViewCell>().OrderBy(c => c.RowIndex).ThenBy(c => c.ColumnIndex).ToList();
        public int Count => grid.SelectedCells.Count;
        public UltraGridCell this[int index] => UltraGridCell.Of(Sorted[index]);
        public IEnumerator GetEnumerator() => Sorted.Select(UltraGridCell.Of).GetEnumerator();
    }

    public class SelectedColumnsCollection
    {
        readonly UltraGrid grid;
        internal SelectedColumnsCollection(UltraGrid grid) { this.grid = grid; }
        public int Count => grid.SelectedColumns.Count;
        public void Clear() { foreach (DataGridViewColumn c in grid.SelectedColumns) c.Selected = false; }
    }

    public class Selected
    {
        internal Selected(UltraGrid grid) { Rows = new SelectedRowsCollection(grid); Cells = new SelectedCellsCollection(grid); Columns = new SelectedColumnsCollection(grid); }
        public SelectedRowsCollection Rows { get; }
        public SelectedCellsCollection Cells { get; }
        public SelectedColumnsCollection Columns { get; }
    }

    public class GridKeyActionMappings
    {
        readonly UltraGrid grid;
        internal GridKeyActionMappings(UltraGrid grid) { this.grid = grid; }
        /// <summary>
        /// Undo and Redo are always refused here, whereas the library allows them when multi-cell
        /// undo is enabled.
        /// </summary>
        public bool IsActionAllowed(UltraGridAction action, long state)
        {
            var s = (UltraGridState)state;
            switch (action)
            {
                case UltraGridAction.EnterEditMode: return s.HasFlag(UltraGridState.Cell) && !s.HasFlag(UltraGridState.InEdit);
                case UltraGridAction.ExitEditMode: return s.HasFlag(UltraGridState.InEdit);
                case UltraGridAction.Undo: case UltraGridAction.Redo: return false;
                default: return s.HasFlag(UltraGridState.Cell);
            }
        }
    }

    // Event arguments and handlers.
    public class CancelableGridEventArgs : CancelEventArgs { }
    public class AfterSelectChangeEventArgs : EventArgs { public Type Type { get; internal set; } }
    public class AfterUltraGridPerformActionEventArgs : EventArgs
    {
        public AfterUltraGridPerformActionEventArgs(UltraGridAction action) { UltraGridAction = action; }
        public UltraGridAction UltraGridAction { get; }
    }
    public class BeforeRowsDeletedEventArgs : CancelEventArgs
    {
        public BeforeRowsDeletedEventArgs(UltraGridRow[] rows) { Rows = rows; }
        public UltraGridRow[] Rows { get; }
        public bool DisplayPromptMsg { get; set; } = true;
    }
    public class CellDataErrorEventArgs : EventArgs
    {
        public bool RaiseErrorEvent { get; set; } = true;
        public bool RestoreOriginalValue { get; set; } = true;
        public bool StayInEditMode { get; set; } = true;
    }
    public class ClickCellEventArgs : EventArgs
    {
        public ClickCellEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; }
    }
    public class DoubleClickHeaderEventArgs : EventArgs
    {
        public DoubleClickHeaderEventArgs(ColumnHeader header) { Header = header; }
        public ColumnHeader Header { get; }
    }
    public class DoubleClickRowEventArgs : EventArgs
    {
        public DoubleClickRowEventArgs(UltraGridRow row) { Row = row; }
        public UltraGridRow Row { get; }
    }
    public enum MultiCellOperation { Copy, Cut, Delete, Paste, Undo, Redo }
    public class MultiCellOperationErrorInfo
    {
        public Exception Exception { get; internal set; }
        public MultiCellOperation Operation { get; internal set; }
    }
    public class ErrorEventArgs : CancelEventArgs
    {
        public MultiCellOperationErrorInfo MultiCellOperationErrorInfo { get; internal set; }
    }
    public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);
    public delegate void AfterUltraGridPerformActionEventHandler(object sender, AfterUltraGridPerformActionEventArgs e);
    public delegate void BeforeRowsDeletedEventHandler(object sender, BeforeRowsDeletedEventArgs e);
    public delegate void CellDataErrorEventHandler(object sender, CellDataErrorEventArgs e);
    public delegate void ClickCellEventHandler(object sender, ClickCellEventArgs e);
    public delegate void DoubleClickHeaderEventHandler(object sender, DoubleClickHeaderEventArgs e);
    public delegate void DoubleClickRowEventHandler(object sender, DoubleClickRowEventArgs e);
    public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);

    /// <summary>The grid; bands, rows and cells wrap the DataGridView's own.</summary>
    public class UltraGrid : DataGridView
    {
        object dataSource;
        public UltraGrid()
        {
            AutoGenerateColumns = false;
            AllowUserToAddRows = false;
            SelectionMode = DataGridViewSelectionMode.RowHeaderSelect;
            DisplayLayout = new UltraGridLayout(this);
            Rows = new RowsCollection(this);
            Selected = new Selected(this);
            KeyActionMappings = new GridKeyActionMappings(this);
        }
        public UltraGridLayout DisplayLayout { get; }
        public new RowsCollection Rows { get; }
        internal DataGridViewRowCollection BaseRows => base.Rows;
        public Selected Selected { get; }
        public GridKeyActionMappings KeyActionMappings { get; }

        public event EventHandler AfterEnterEditMode;
        public event AfterUltraGridPerformActionEventHandler AfterPerformAction;
        public event EventHandler AfterRowActivate;
        public event AfterSelectChangeEventHandler AfterSelectChange;
        public event BeforeRowsDeletedEventHandler BeforeRowsDeleted;
        public event CellDataErrorEventHandler CellDataError;
        public event ClickCellEventHandler ClickCell;
        public event DoubleClickHeaderEventHandler DoubleClickHeader;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event ErrorEventHandler Error;

        public new object DataSource
        {
            get => dataSource;
            set
            {
                if (dataSource is UltraDataSource old) old.ColumnsChanged -= OnSourceColumnsChanged;
                dataSource = value;
                base.DataSource = null;
                base.Columns.Clear();
                AutoGenerateColumns = !(value is UltraDataSource);
                if (value is UltraDataSource uds) uds.ColumnsChanged += OnSourceColumnsChanged;
                base.DataSource = value;
                EnsureColumns();
                ApplyLayout();
            }
        }

        void OnSourceColumnsChanged(object sender, EventArgs e) => EnsureColumns();

        /// <summary>Keeps one grid column per data source column, in the source's order.</summary>
        internal void EnsureColumns()
        {
            if (!(dataSource is UltraDataSource uds)) return;
            var keys = uds.Table.Columns.Cast<System.Data.DataColumn>().ToList();
            foreach (var c in Columns.Cast<DataGridViewColumn>().Where(c => !keys.Any(k => k.ColumnName == c.Name)).ToList()) Columns.Remove(c);
            for (int i = 0; i < keys.Count; i++)
            {
                var k = keys[i];
                var col = Columns[k.ColumnName];
                if (col == null)
                {
                    col = k.DataType == typeof(bool) ? (DataGridViewColumn)new DataGridViewCheckBoxColumn() : new DataGridViewTextBoxColumn();
                    col.Name = k.ColumnName; col.HeaderText = k.ColumnName; col.DataPropertyName = k.ColumnName;
                    col.SortMode = DataGridViewColumnSortMode.NotSortable;
                    Columns.Insert(Math.Min(i, Columns.Count), col);
                }
                col.ReadOnly = UltraDataColumn.Of(uds, k).IsReadOnly;
            }
            ExtendLastColumn();
        }

        /// <summary>
        /// Runs only when DataSource is set and when the control is created, so Override changes
        /// made afterwards have no effect until one of those happens again, whereas the library
        /// applies layout changes as they are made.
        /// </summary>
        void ApplyLayout()
        {
            var o = DisplayLayout.Override;
            AllowUserToAddRows = o.AllowAddNew == AllowAddNew.Yes || o.AllowAddNew == AllowAddNew.TemplateOnBottom || o.AllowAddNew == AllowAddNew.FixedAddRowOnBottom;
            AllowUserToDeleteRows = o.AllowDelete != DefaultableBoolean.False;
            MultiSelect = o.SelectTypeRow != SelectType.Single && o.SelectTypeRow != SelectType.SingleAutoDrag;
            if (o.CellClickAction == CellClickAction.RowSelect) SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            if (!o.RowAlternateAppearance.BackColor.IsEmpty) AlternatingRowsDefaultCellStyle.BackColor = o.RowAlternateAppearance.BackColor;
            AutoSizeColumnsMode = DisplayLayout.AutoFitStyle == AutoFitStyle.ResizeAllColumns ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            ExtendLastColumn();
        }

        void ExtendLastColumn()
        {
            if (DisplayLayout.AutoFitStyle != AutoFitStyle.ExtendLastColumn || Columns.Count == 0) return;
            var last = Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None);
            foreach (DataGridViewColumn c in Columns) c.AutoSizeMode = c == last ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.NotSet;
        }

        protected override void OnCreateControl() { base.OnCreateControl(); ApplyLayout(); }

        public UltraGridRow ActiveRow
        {
            get => CurrentRow == null || CurrentRow.IsNewRow ? null : UltraGridRow.Of(CurrentRow);
            set => value?.Activate();
        }
        public UltraGridCell ActiveCell
        {
            get => UltraGridCell.Of(CurrentCell);
            set => CurrentCell = value?.Cell;
        }
        /// <summary>
        /// RowDirty is never set here, and Row is set only together with Cell, so state checks on a
        /// row with pending changes differ from the library's.
        /// </summary>
        public long CurrentState
        {
            get
            {
                UltraGridState s = 0;
                if (CurrentCell != null) s |= UltraGridState.Cell | UltraGridState.Row;
                if (IsCurrentCellInEditMode) s |= UltraGridState.InEdit;
                if (IsCurrentCellDirty) s |= UltraGridState.HasEdit;
                return (long)s;
            }
        }

        public bool PerformAction(UltraGridAction action) => PerformAction(action, false, false);
        /// <summary>
        /// Copy, Cut, DeleteCells and Paste run whatever AllowMultiCellOperations says, whereas the
        /// library performs them only when that setting permits the operation.
        /// </summary>
        public bool PerformAction(UltraGridAction action, bool shift, bool control)
        {
            bool done = true;
            var cell = CurrentCell;
            switch (action)
            {
                case UltraGridAction.EnterEditMode: done = cell != null && BeginEdit(false); if (done) AfterEnterEditMode?.Invoke(this, EventArgs.Empty); break;
                case UltraGridAction.ExitEditMode: done = EndEdit(); break;
                case UltraGridAction.AboveCell: done = MoveTo(cell?.RowIndex - 1, cell?.ColumnIndex); break;
                case UltraGridAction.BelowCell: done = MoveTo(cell?.RowIndex + 1, cell?.ColumnIndex); break;
                case UltraGridAction.NextCell: done = MoveTo(cell?.RowIndex, cell?.ColumnIndex + 1); break;
                case UltraGridAction.PrevCell: done = MoveTo(cell?.RowIndex, cell?.ColumnIndex - 1); break;
                case UltraGridAction.NextRowFirstCell: done = MoveTo(cell?.RowIndex + 1, 0); break;
                case UltraGridAction.PrevRowFirstCell: done = MoveTo(cell?.RowIndex - 1, 0); break;
                case UltraGridAction.Copy: done = CopySelection(); break;
                case UltraGridAction.Cut: done = CopySelection() && ClearSelectedCells(); break;
                case UltraGridAction.DeleteCells: done = ClearSelectedCells(); break;
                case UltraGridAction.Paste: case UltraGridAction.PasteCells: done = PasteText(); break;
                default: done = false; break; // Undo and Redo: the DataGridView keeps no history.
            }
            if (done) AfterPerformAction?.Invoke(this, new AfterUltraGridPerformActionEventArgs(action));
            return done;
        }

        bool MoveTo(int? row, int? col)
        {
            if (row == null || col == null || row < 0 || col < 0 || row >= Rows.Count || col >= Columns.Count) return false;
            CurrentCell = base.Rows[row.Value].Cells[col.Value];
            return true;
        }

        bool CopySelection()
        {
            var data = GetClipboardContent();
            if (data == null) return false;
            Clipboard.SetDataObject(data);
            return true;
        }

        bool ClearSelectedCells()
        {
            foreach (DataGridViewCell c in SelectedCells) if (!c.ReadOnly) c.Value = DBNull.Value;
            return SelectedCells.Count > 0;
        }

        bool PasteText()
        {
            var text = Clipboard.GetText();
            var start = SelectedCells.Cast<DataGridViewCell>().OrderBy(c => c.RowIndex).ThenBy(c => c.ColumnIndex).FirstOrDefault() ?? CurrentCell;
            if (string.IsNullOrEmpty(text) || start == null) return false;
            var lines = text.TrimEnd('\r', '\n').Split(new[] { "\r\n", "\n" }, StringSplitOptions.None);
            for (int i = 0; i < lines.Length && start.RowIndex + i < Rows.Count; i++)
            {
                var parts = lines[i].Split('\t');
                for (int j = 0; j < parts.Length && start.ColumnIndex + j < Columns.Count; j++)
                {
                    var c = base.Rows[start.RowIndex + i].Cells[start.ColumnIndex + j];
                    if (!c.ReadOnly) c.Value = parts[j];
                }
            }
            return true;
        }

        public void DeleteSelectedRows() => DeleteSelectedRows(true);
        public void DeleteSelectedRows(bool displayPrompt)
        {
            var rows = Selected.Rows.Cast<UltraGridRow>().ToArray();
            if (rows.Length == 0) return;
            var e = new BeforeRowsDeletedEventArgs(rows) { DisplayPromptMsg = displayPrompt };
            BeforeRowsDeleted?.Invoke(this, e);
            if (e.Cancel) return;
            if (e.DisplayPromptMsg && MessageBox.Show($"You have selected {rows.Length} row(s) for deletion. Delete them?", "Delete Rows", MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            // A bound row goes from its DataTable (Mono's DataGridView would drop the last row instead).
            foreach (var o in rows.OrderByDescending(r => r.Index).Select(r => r.Row.DataBoundItem ?? r.Row).ToList())
                if (o is System.Data.DataRowView v) v.Row.Table.Rows.Remove(v.Row); else base.Rows.Remove((DataGridViewRow)o);
        }

        internal UIElement HitTestElement(Point p)
        {
            var h = HitTest(p.X, p.Y);
            switch (h.Type)
            {
                case DataGridViewHitTestType.Cell:
                    return new UIElement(UltraGridCell.Of(base.Rows[h.RowIndex].Cells[h.ColumnIndex]), UltraGridRow.Of(base.Rows[h.RowIndex]), UltraGridColumn.Of(Columns[h.ColumnIndex]));
                case DataGridViewHitTestType.ColumnHeader: return new UIElement(UltraGridColumn.Of(Columns[h.ColumnIndex]));
                case DataGridViewHitTestType.RowHeader: return new UIElement(UltraGridRow.Of(base.Rows[h.RowIndex]));
                default: return new UIElement();
            }
        }

        /// <summary>
        /// Prints one page holding a bitmap of the control as drawn on screen, so rows scrolled out
        /// of view are left off, unlike the library, which prints all rows across as many pages as
        /// needed.
        /// </summary>
        public void Print() => MakePrintDocument().Print();
        public void PrintPreview() { using (var d = new PrintPreviewDialog { Document = MakePrintDocument() }) d.ShowDialog(FindForm()); }
        PrintDocument MakePrintDocument()
        {
            var doc = new PrintDocument();
            doc.PrintPage += (s, e) =>
            {
                using (var bmp = new Bitmap(Width, Height)) { DrawToBitmap(bmp, new Rectangle(0, 0, Width, Height)); e.Graphics.DrawImage(bmp, e.MarginBounds.Location); }
            };
            return doc;
        }

        /// <summary>
        /// Type is always UltraGridRow, even when cells were selected, unlike the library, which
        /// reports the type of object whose selection changed.
        /// </summary>
        protected override void OnSelectionChanged(EventArgs e) { base.OnSelectionChanged(e); AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs { Type = typeof(UltraGridRow) }); }
        protected override void OnRowEnter(DataGridViewCellEventArgs e) { base.OnRowEnter(e); BeginInvokeIfCreated(() => AfterRowActivate?.Invoke(this, EventArgs.Empty)); }
        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0) ClickCell?.Invoke(this, new ClickCellEventArgs(UltraGridCell.Of(base.Rows[e.RowIndex].Cells[e.ColumnIndex])));
        }
        protected override void OnCellDoubleClick(DataGridViewCellEventArgs e)
        {
            base.OnCellDoubleClick(e);
            if (e.RowIndex >= 0) DoubleClickRow?.Invoke(this, new DoubleClickRowEventArgs(UltraGridRow.Of(base.Rows[e.RowIndex])));
        }
        protected override void OnColumnHeaderMouseDoubleClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnColumnHeaderMouseDoubleClick(e);
            if (e.ColumnIndex >= 0) DoubleClickHeader?.Invoke(this, new DoubleClickHeaderEventArgs(UltraGridColumn.Of(Columns[e.ColumnIndex]).Header));
        }
        protected override void OnCellBeginEdit(DataGridViewCellCancelEventArgs e) { base.OnCellBeginEdit(e); if (!e.Cancel) BeginInvokeIfCreated(() => AfterEnterEditMode?.Invoke(this, EventArgs.Empty)); }
        protected override void OnUserDeletingRow(DataGridViewRowCancelEventArgs e)
        {
            base.OnUserDeletingRow(e);
            var a = new BeforeRowsDeletedEventArgs(new[] { UltraGridRow.Of(e.Row) }) { DisplayPromptMsg = false };
            BeforeRowsDeleted?.Invoke(this, a);
            e.Cancel = a.Cancel;
        }
        protected override void OnDataError(bool displayErrorDialogIfNoHandler, DataGridViewDataErrorEventArgs e)
        {
            var a = new CellDataErrorEventArgs();
            CellDataError?.Invoke(this, a);
            if (a.RaiseErrorEvent)
            {
                var err = new ErrorEventArgs { MultiCellOperationErrorInfo = new MultiCellOperationErrorInfo { Exception = e.Exception } };
                Error?.Invoke(this, err);
                if (Error == null && displayErrorDialogIfNoHandler) MessageBox.Show(e.Exception?.Message, "Data Error");
            }
            if (a.RestoreOriginalValue) CancelEdit();
            e.Cancel = a.StayInEditMode;
            e.ThrowException = false;
        }

        void BeginInvokeIfCreated(Action a) { if (IsHandleCreated) BeginInvoke(a); else a(); }
    }
}
