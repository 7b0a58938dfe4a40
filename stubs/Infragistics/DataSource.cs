// Stand-in for the Infragistics WinForms controls: UltraDataSource on a System.Data.DataTable.
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;

namespace Infragistics.Win.UltraWinDataSource
{
    /// <summary>Rows and columns held in a DataTable; a grid binds to it through IListSource.</summary>
    public class UltraDataSource : Component, IListSource, ISupportInitialize
    {
        internal readonly DataTable Table = new DataTable("Band 0");
        internal event EventHandler ColumnsChanged;
        public UltraDataSource() { Band = new UltraDataBand(this); Rows = new UltraDataRowsCollection(this); }
        public UltraDataSource(IContainer container) : this() { container?.Add(this); }
        public UltraDataBand Band { get; }
        public UltraDataRowsCollection Rows { get; }
        internal void OnColumnsChanged() => ColumnsChanged?.Invoke(this, EventArgs.Empty);
        bool IListSource.ContainsListCollection => false;
        /// <summary>
        /// Binding goes through the DataTable's list, so a grid sees plain DataTable columns and
        /// rows. Cell values live only in that table, whereas the Infragistics UltraDataSource also
        /// has child bands and raises events such as CellDataRequested to supply values on demand,
        /// which this stub lacks.
        /// </summary>
        IList IListSource.GetList() => ((IListSource)Table).GetList();
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class UltraDataBand
    {
        readonly UltraDataSource owner;
        DefaultableBoolean readOnly;
        internal UltraDataBand(UltraDataSource owner) { this.owner = owner; Columns = new UltraDataColumnsCollection(owner); }
        public string Key { get; set; } = "Band 0";
        public UltraDataColumnsCollection Columns { get; }
        public DefaultableBoolean ReadOnly { get => readOnly; set { readOnly = value; owner.OnColumnsChanged(); } }
    }

    public class UltraDataColumn
    {
        internal readonly DataColumn Column;
        readonly UltraDataSource owner;
        DefaultableBoolean readOnly, allowDBNull;
        internal UltraDataColumn(UltraDataSource owner, DataColumn column) { this.owner = owner; Column = column; column.ExtendedProperties["ig"] = this; }
        internal static UltraDataColumn Of(UltraDataSource owner, DataColumn c) => c.ExtendedProperties["ig"] as UltraDataColumn ?? new UltraDataColumn(owner, c);
        public string Key { get => Column.ColumnName; set { Column.ColumnName = value; owner.OnColumnsChanged(); } }
        public object Tag { get; set; }
        public int Index => Column.Ordinal;
        public DefaultableBoolean ReadOnly { get => readOnly; set { readOnly = value; owner.OnColumnsChanged(); } }
        public DefaultableBoolean AllowDBNull { get => allowDBNull; set { allowDBNull = value; Column.AllowDBNull = value != DefaultableBoolean.False; } }
        internal bool IsReadOnly => readOnly == DefaultableBoolean.True || (readOnly == DefaultableBoolean.Default && owner.Band.ReadOnly == DefaultableBoolean.True);
    }

    public class UltraDataColumnsCollection : IEnumerable
    {
        readonly UltraDataSource owner;
        internal UltraDataColumnsCollection(UltraDataSource owner) { this.owner = owner; }
        DataColumnCollection Cols => owner.Table.Columns;
        public int Count => Cols.Count;
        public UltraDataColumn this[int index] => UltraDataColumn.Of(owner, Cols[index]);
        public UltraDataColumn this[string key] => Cols.Contains(key) ? UltraDataColumn.Of(owner, Cols[key]) : throw new ArgumentException("Key not found: " + key);
        public int IndexOf(string key) => Cols.IndexOf(key);
        public UltraDataColumn Add(string key) => Add(key, typeof(string));
        public UltraDataColumn Add(string key, Type dataType) => Insert(Cols.Count, key, dataType);
        public UltraDataColumn Insert(int index, string key, Type dataType)
        {
            var c = Cols.Add(key, dataType);
            c.SetOrdinal(index);
            var u = new UltraDataColumn(owner, c);
            owner.OnColumnsChanged();
            return u;
        }
        public void Remove(string key) { Cols.Remove(key); owner.OnColumnsChanged(); }
        public void Remove(UltraDataColumn column) => Remove(column.Key);
        public void Clear() { owner.Table.Rows.Clear(); Cols.Clear(); owner.OnColumnsChanged(); }
        public IEnumerator GetEnumerator() { foreach (DataColumn c in Cols) yield return UltraDataColumn.Of(owner, c); }
    }

    public class UltraDataRow
    {
        internal readonly DataRow Row;
        internal UltraDataRow(DataRow row) { Row = row; }
        internal static UltraDataRow Of(DataRow r) => r.Table.ExtendedProperties[r] as UltraDataRow ?? Cache(r);
        static UltraDataRow Cache(DataRow r) { var u = new UltraDataRow(r); r.Table.ExtendedProperties[r] = u; return u; }
        public int Index => Row.Table.Rows.IndexOf(Row);
        public object Tag { get; set; }
        static object Out(object v) => v is DBNull ? null : v;
        public object GetCellValue(int column) => Out(Row[column]);
        public object GetCellValue(string column) => Out(Row[column]);
        public object GetCellValue(UltraDataColumn column) => Out(Row[column.Column]);
        public void SetCellValue(int column, object value) => Row[column] = value ?? DBNull.Value;
        public void SetCellValue(string column, object value) => Row[column] = value ?? DBNull.Value;
        public void SetCellValue(UltraDataColumn column, object value) => Row[column.Column] = value ?? DBNull.Value;
        public object this[int column] { get => GetCellValue(column); set => SetCellValue(column, value); }
        public object this[string column] { get => GetCellValue(column); set => SetCellValue(column, value); }
    }

    public class UltraDataRowsCollection : IEnumerable
    {
        readonly UltraDataSource owner;
        internal UltraDataRowsCollection(UltraDataSource owner) { this.owner = owner; }
        DataRowCollection Rows => owner.Table.Rows;
        public int Count => Rows.Count;
        public UltraDataRow this[int index] => UltraDataRow.Of(Rows[index]);
        public UltraDataRow Add() => Insert(Rows.Count);
        public UltraDataRow Insert(int index) => Insert(index, null);
        public UltraDataRow Insert(int index, object[] cellValues)
        {
            var r = owner.Table.NewRow();
            if (cellValues != null) for (int i = 0; i < cellValues.Length; i++) r[i] = cellValues[i] ?? DBNull.Value;
            Rows.InsertAt(r, index);
            return UltraDataRow.Of(r);
        }
        public void RemoveAt(int index) => Rows.RemoveAt(index);
        public void Clear() => Rows.Clear();
        public IEnumerator GetEnumerator() { foreach (DataRow r in Rows) yield return UltraDataRow.Of(r); }
    }
}
