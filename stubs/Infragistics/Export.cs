// Stand-in for the Infragistics WinForms controls: the grid's Excel, Word and document exporters.
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Documents.Excel;

namespace Infragistics.Win.UltraWinGrid
{
    internal static class GridExport
    {
        /// <summary>The visible columns in display order.</summary>
        internal static DataGridViewColumn[] Columns(UltraGrid grid) =>
            grid.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).OrderBy(c => c.DisplayIndex).ToArray();
    }
}

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    /// <summary>Writes the grid's headers and rows into a workbook and saves it.</summary>
    public class UltraGridExcelExporter : Component
    {
        public UltraGridExcelExporter() { }
        public UltraGridExcelExporter(IContainer container) : this() { container?.Add(this); }

        public Workbook Export(UltraGrid grid, string fileName)
        {
            var wb = new Workbook();
            Export(grid, wb.Worksheets.Add("Sheet1"));
            wb.Save(fileName);
            return wb;
        }

        /// <summary>
        /// Only header texts and raw cell values of the visible columns are written: one header
        /// row, then one row per grid row. The Infragistics exporter also carries appearances and
        /// child bands into the sheet.
        /// </summary>
        public Worksheet Export(UltraGrid grid, Worksheet sheet)
        {
            var cols = GridExport.Columns(grid);
            for (int c = 0; c < cols.Length; c++) sheet.Rows[0].Cells[c].Value = cols[c].HeaderText;
            for (int r = 0; r < grid.Rows.Count; r++)
                for (int c = 0; c < cols.Length; c++)
                {
                    var v = grid.Rows[r].Cells[cols[c].Index].Value;
                    sheet.Rows[r + 1].Cells[c].Value = v is DBNull ? null : v;
                }
            return sheet;
        }
    }
}

namespace Infragistics.Win.UltraWinGrid.WordWriter
{
    /// <summary>Writes the grid as a table into a .docx document (NPOI XWPF).</summary>
    public class UltraGridWordWriter : Component
    {
        public UltraGridWordWriter() { }
        public UltraGridWordWriter(IContainer container) : this() { container?.Add(this); }

        /// <summary>
        /// Each cell's display Text becomes plain table text, with no fonts, colors or child bands.
        /// The Infragistics Word writer also exports the grid's formatting.
        /// </summary>
        public void Export(UltraGrid grid, string fileName)
        {
            var cols = GridExport.Columns(grid);
            using (var doc = new NPOI.XWPF.UserModel.XWPFDocument())
            {
                var table = doc.CreateTable(grid.Rows.Count + 1, Math.Max(cols.Length, 1));
                for (int c = 0; c < cols.Length; c++) table.GetRow(0).GetCell(c).SetText(cols[c].HeaderText ?? "");
                for (int r = 0; r < grid.Rows.Count; r++)
                    for (int c = 0; c < cols.Length; c++)
                        table.GetRow(r + 1).GetCell(c).SetText(grid.Rows[r].Cells[cols[c].Index].Text ?? "");
                using (var s = File.Create(fileName)) doc.Write(s);
            }
        }
    }
}

namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    /// <summary>PDF and XPS output has no library here: Export refuses with a clear message.</summary>
    public class UltraGridDocumentExporter : Component
    {
        public UltraGridDocumentExporter() { }
        public UltraGridDocumentExporter(IContainer container) : this() { container?.Add(this); }
        public Infragistics.Documents.Reports.Report.PageOrientation TargetPaperOrientation { get; set; }
        public Infragistics.Documents.Reports.Report.PageSize TargetPaperSize { get; set; }
        /// <summary>
        /// This throws for every format value, including PDF and XPS, which the Infragistics
        /// document exporter writes to a file.
        /// </summary>
        public void Export(UltraGrid grid, string fileName, GridExportFileFormat format) =>
            throw new NotSupportedException(format + " export is not available in this build.");
    }
}

namespace Infragistics.Documents.Reports.Report
{
    public enum PageOrientation { Default, Portrait, Landscape }
    public class PageSize
    {
        public PageSize(float width, float height) { Width = width; Height = height; }
        public float Width { get; }
        public float Height { get; }
    }
    public static class PageSizes
    {
        public static readonly PageSize A4 = new PageSize(595, 842);
    }
}
