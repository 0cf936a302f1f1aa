// Stand-in for Excel, a host program that can't be had here. CreateObject("Excel.Application")
// finds Application through its ProgId. It keeps the cells written to it; SaveAs writes them to
// the file as text, one row a line with tabs between the cells, and showing it without a file
// writes them to a file in the temp folder and prints that path.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace ExcelStandIn
{
    [ProgId("Excel.Application")]
    public class Application
    {
        private readonly List<Workbook> books = new List<Workbook>();
        public Workbooks Workbooks { get { return new Workbooks(this); } }
        public Workbook ActiveWorkbook { get { return books.LastOrDefault(); } }
        internal Workbook Add() { var b = new Workbook(); books.Add(b); return b; }

        public bool Visible
        {
            set
            {
                if (value && ActiveWorkbook != null)
                {
                    var path = Path.Combine(Path.GetTempPath(), "excel-" + Guid.NewGuid().ToString("N") + ".txt");
                    ActiveWorkbook.SaveAs(path);
                    Console.WriteLine(path);
                }
            }
        }

        public void Quit() { books.Clear(); }
    }

    public class Workbooks
    {
        private readonly Application app;
        internal Workbooks(Application app) { this.app = app; }
        public Workbook Add(object Template = null) { return app.Add(); }
    }

    public class Workbook
    {
        private readonly Worksheet sheet = new Worksheet();
        public Sheets Worksheets { get { return new Sheets(sheet); } }
        public Charts Charts { get; } = new Charts();

        public void SaveAs(object Filename)
        {
            File.WriteAllLines(Convert.ToString(Filename), sheet.Lines());
        }
    }

    public class Sheets
    {
        private readonly Worksheet sheet;
        internal Sheets(Worksheet sheet) { this.sheet = sheet; }
        public Worksheet this[object Index] { get { return sheet; } }
    }

    public class Worksheet
    {
        internal readonly Dictionary<(int, int), object> Values = new Dictionary<(int, int), object>();
        public Cells Cells { get { return new Cells(this); } }

        internal IEnumerable<string> Lines()
        {
            if (Values.Count == 0) yield break;
            int rows = Values.Keys.Max(k => k.Item1), cols = Values.Keys.Max(k => k.Item2);
            for (int r = 1; r <= rows; r++)
                yield return string.Join("\t", Enumerable.Range(1, cols).Select(c => Values.TryGetValue((r, c), out var v) && v != null && !(v is DBNull) ? Convert.ToString(v) : ""));
        }
    }

    public class Cells
    {
        private readonly Worksheet sheet;
        internal Cells(Worksheet sheet) { this.sheet = sheet; }
        public Range this[object RowIndex, object ColumnIndex] { get { return new Range(sheet, Convert.ToInt32(RowIndex), Convert.ToInt32(ColumnIndex)); } }
    }

    public class Range
    {
        private readonly Worksheet sheet;
        private readonly int row, col;
        internal Range(Worksheet sheet, int row, int col) { this.sheet = sheet; this.row = row; this.col = col; }

        public object Value
        {
            set { sheet.Values[(row, col)] = value; }
        }
    }

    public class Charts
    {
        public Chart Add() { return new Chart(); }
    }

    /// <summary>A chart of the sheet's cells; drawing it is Excel's part.</summary>
    public class Chart { }
}
