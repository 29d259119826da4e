// Stand-in for Microsoft Excel's interop types, used where Excel cannot be had (Excel is a host
// program and is not rebuilt here). It holds only the members that MainWindow.xaml.cs calls, and
// keeps what is written in memory: nothing is read from or saved to a workbook file.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public class Application
    {
        public Workbooks Workbooks { get; } = new Workbooks();
        public bool Visible { get; set; }
    }

    public class Workbooks
    {
        public Workbook Add() => new Workbook();
        public Workbook Open(string Filename) => new Workbook();
    }

    public class Workbook
    {
        public Sheets Sheets { get; } = new Sheets();
    }

    public class Sheets
    {
        private readonly Dictionary<object, Worksheet> sheets = new Dictionary<object, Worksheet>();

        // A sheet asked for by name or number is made empty the first time.
        public Worksheet this[object Index] =>
            sheets.TryGetValue(Index, out Worksheet sheet) ? sheet : sheets[Index] = new Worksheet();
    }

    public class Worksheet
    {
        internal readonly Dictionary<(int, int), object> values = new Dictionary<(int, int), object>();
        public Range Cells => new Range(this, 0, 0);
    }

    public class Range
    {
        private readonly Worksheet sheet;
        private readonly int row, column;

        internal Range(Worksheet sheet, int row, int column)
        {
            this.sheet = sheet;
            this.row = row;
            this.column = column;
        }

        public Range this[int RowIndex, int ColumnIndex] => new Range(sheet, RowIndex, ColumnIndex);

        public object Value
        {
            get => sheet.values.TryGetValue((row, column), out object value) ? value : null;
            set => sheet.values[(row, column)] = value;
        }

        public string Text => Value?.ToString() ?? "";
    }
}
