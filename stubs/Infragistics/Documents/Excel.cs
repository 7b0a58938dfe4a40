// Stand-in for the Infragistics document library: Infragistics.Documents.Excel, read and written through NPOI.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;

namespace Infragistics.Documents.Excel
{
    public enum WorkbookFormat { Excel97To2003, Excel2007 }

    /// <summary>A workbook held in memory; Load and Save go through NPOI (.xls, or .xlsx by extension).</summary>
    public class Workbook
    {
        public Workbook() : this(WorkbookFormat.Excel97To2003) { }
        public Workbook(WorkbookFormat format) { CurrentFormat = format; Worksheets = new WorksheetCollection(); }
        public WorkbookFormat CurrentFormat { get; set; }
        public WorksheetCollection Worksheets { get; }

        public static Workbook Load(string fileName) { using (var s = File.OpenRead(fileName)) return Load(s); }
        public static Workbook Load(Stream stream)
        {
            var npoi = WorkbookFactory.Create(stream);
            var wb = new Workbook(npoi is XSSFWorkbook ? WorkbookFormat.Excel2007 : WorkbookFormat.Excel97To2003);
            for (int i = 0; i < npoi.NumberOfSheets; i++)
            {
                var src = npoi.GetSheetAt(i);
                var ws = wb.Worksheets.Add(src.SheetName);
                foreach (IRow r in src)
                    foreach (var c in r.Cells)
                        ws.Rows[r.RowNum].Cells[c.ColumnIndex].Value = Read(c, c.CellType);
            }
            return wb;
        }

        static object Read(ICell c, CellType type)
        {
            switch (type)
            {
                case CellType.Numeric: return DateUtil.IsCellDateFormatted(c) ? (object)c.DateCellValue : c.NumericCellValue;
                case CellType.Boolean: return c.BooleanCellValue;
                case CellType.String: return c.StringCellValue;
                // A formula cell loads as its cached result only, so the formula text is lost and
                // a later Save writes a plain value; an Infragistics workbook keeps cell formulas.
                case CellType.Formula: return Read(c, c.CachedFormulaResultType);
                default: return null;
            }
        }

        public void Save(string fileName)
        {
            using (var s = File.Create(fileName))
                Save(s, fileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) ? WorkbookFormat.Excel2007 : CurrentFormat);
        }
        public void Save(Stream stream) => Save(stream, CurrentFormat);

        /// <summary>
        /// Only cell values are written. Styles, formulas, column widths and merged regions are not
        /// kept, and every DateTime gets one shared "yyyy-mm-dd hh:mm" format. An Infragistics
        /// workbook saves all of these.
        /// </summary>
        void Save(Stream stream, WorkbookFormat format)
        {
            IWorkbook npoi = format == WorkbookFormat.Excel2007 ? (IWorkbook)new XSSFWorkbook() : new HSSFWorkbook();
            ICellStyle dateStyle = null;
            foreach (Worksheet ws in Worksheets)
            {
                var sheet = npoi.CreateSheet(ws.Name);
                foreach (var row in ws.Rows)
                {
                    var r = sheet.CreateRow(row.Index);
                    foreach (var cell in row.Cells)
                    {
                        var v = cell.Value;
                        if (v == null || v is DBNull) continue;
                        var c = r.CreateCell(cell.ColumnIndex);
                        switch (v)
                        {
                            case bool b: c.SetCellValue(b); break;
                            case DateTime d:
                                if (dateStyle == null) { dateStyle = npoi.CreateCellStyle(); dateStyle.DataFormat = npoi.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm"); }
                                c.SetCellValue(d); c.CellStyle = dateStyle; break;
                            case string str: c.SetCellValue(str); break;
                            default:
                                if (v is IConvertible && !(v is char) && double.TryParse(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out var num)) c.SetCellValue(num);
                                else c.SetCellValue(v.ToString());
                                break;
                        }
                    }
                }
            }
            npoi.Write(stream, true);
        }
    }

    public class WorksheetCollection : IEnumerable<Worksheet>
    {
        readonly List<Worksheet> list = new List<Worksheet>();
        public int Count => list.Count;
        public Worksheet this[int index] => list[index];
        public Worksheet this[string name] => list.FirstOrDefault(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new KeyNotFoundException("No worksheet named " + name);
        public Worksheet Add(string name) { var w = new Worksheet(name); list.Add(w); return w; }
        public IEnumerator<Worksheet> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Worksheet
    {
        internal Worksheet(string name) { Name = name; Rows = new WorksheetRowCollection(); }
        public string Name { get; set; }
        public WorksheetRowCollection Rows { get; }
        /// <summary>The cell at an A1-style reference.</summary>
        public WorksheetCell GetCell(string reference)
        {
            var r = new CellReference(reference);
            return Rows[r.Row].Cells[r.Col];
        }
    }

    public class WorksheetRowCollection : IEnumerable<WorksheetRow>
    {
        readonly SortedDictionary<int, WorksheetRow> rows = new SortedDictionary<int, WorksheetRow>();
        public WorksheetRow this[int index] => rows.TryGetValue(index, out var r) ? r : rows[index] = new WorksheetRow(index);
        public IEnumerator<WorksheetRow> GetEnumerator() => rows.Values.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class WorksheetRow
    {
        internal WorksheetRow(int index) { Index = index; Cells = new WorksheetCellCollection(this); }
        public int Index { get; }
        public WorksheetCellCollection Cells { get; }
    }

    public class WorksheetCellCollection : IEnumerable<WorksheetCell>
    {
        readonly WorksheetRow row;
        readonly SortedDictionary<int, WorksheetCell> cells = new SortedDictionary<int, WorksheetCell>();
        internal WorksheetCellCollection(WorksheetRow row) { this.row = row; }
        public WorksheetCell this[int index] => cells.TryGetValue(index, out var c) ? c : cells[index] = new WorksheetCell(row.Index, index);
        public IEnumerator<WorksheetCell> GetEnumerator() => cells.Values.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class WorksheetCell
    {
        internal WorksheetCell(int row, int column) { RowIndex = row; ColumnIndex = column; }
        public int RowIndex { get; }
        public int ColumnIndex { get; }
        public object Value { get; set; }
    }
}
