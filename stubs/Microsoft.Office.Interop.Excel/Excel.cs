// Stands in for Microsoft.Office.Interop.Excel, the COM bridge to the Excel host program, which is
// not available here. Only ExcelExporter.Export names it (and nothing calls that): the members it
// uses hold their values in memory; SaveAs refuses, since there is no Excel to write the workbook.
using System;
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlSaveAsAccessMode { xlExclusive = 3, xlNoChange = 1, xlShared = 2 }

    public class Application
    {
        public Workbooks Workbooks { get; } = new Workbooks();
    }

    public class Workbooks
    {
        public Workbook Add(object Template = null) => new Workbook();
    }

    public class Workbook
    {
        public object ActiveSheet { get; } = new Worksheet();

        public void SaveAs(object Filename, object FileFormat, object Password, object WriteResPassword,
            object ReadOnlyRecommended, object CreateBackup, XlSaveAsAccessMode AccessMode, object ConflictResolution,
            object AddToMru, object TextCodepage, object TextVisualLayout, object Local)
        {
            throw new NotSupportedException("The Excel host program is not available to save " + Filename + ".");
        }

        public void Close() { }
    }

    public class Worksheet
    {
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>();

        public Range Cells => new Range(this);
        public Range Columns => new Range(this);

        public Range Range(object Cell1, object Cell2) => new Range(this);
    }

    public class Range
    {
        private readonly Worksheet _sheet;

        internal Range(Worksheet sheet)
        {
            _sheet = sheet;
        }

        public Font Font { get; } = new Font();

        public object this[object RowIndex, object ColumnIndex]
        {
            get { _sheet.Values.TryGetValue(RowIndex + "," + ColumnIndex, out var v); return v; }
            set { _sheet.Values[RowIndex + "," + ColumnIndex] = value; }
        }

        public void AutoFit() { }
    }

    public class Font
    {
        public bool Bold { get; set; }
        public double Size { get; set; } = 11;
    }
}
