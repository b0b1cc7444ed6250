// Stands in for GemBox.Spreadsheet, the spreadsheet library that ExcelExporter.ExportReport uses to
// write a report grid to an .xlsx. Written from the program's calls: each member hands its work on to
// ClosedXML. Row and column numbers are zero-based, as the program passes them.
// SetLicense accepts no key: Save refuses with a LicenseException unless a test's own call has set
// SpreadsheetInfo.Licensed (internal, seen only by the test projects).
using System;
using System.ComponentModel;
using System.Data;
using ClosedXML.Excel;

namespace GemBox.Spreadsheet
{
    public static class SpreadsheetInfo
    {
        internal static bool Licensed { get; set; }

        public static void SetLicense(string serialKey)
        {
            // No key is known to this stand-in, so none grants a licence.
        }
    }

    public class ExcelFile
    {
        internal readonly XLWorkbook Book = new XLWorkbook();

        public ExcelFile() => Worksheets = new ExcelWorksheetCollection(this);

        public ExcelWorksheetCollection Worksheets { get; }

        public void Save(string fileName)
        {
            if (!SpreadsheetInfo.Licensed)
                throw new LicenseException(typeof(ExcelFile), this, "GemBox.Spreadsheet has no valid licence key; the workbook is not saved.");
            Book.SaveAs(fileName);
        }
    }

    public class ExcelWorksheetCollection
    {
        private readonly ExcelFile _file;

        internal ExcelWorksheetCollection(ExcelFile file) => _file = file;

        public ExcelWorksheet this[string name] => new ExcelWorksheet(_file.Book.Worksheet(name));

        public ExcelWorksheet Add(string name) => new ExcelWorksheet(_file.Book.Worksheets.Add(name));
    }

    public class ExcelWorksheet
    {
        private readonly IXLWorksheet _sheet;

        internal ExcelWorksheet(IXLWorksheet sheet) => _sheet = sheet;

        public CellRange Cells => new CellRange(_sheet, null);

        public ExcelColumnCollection Columns => new ExcelColumnCollection(_sheet);

        public WorksheetPanes Panes
        {
            set
            {
                if (value.State != PanesState.Frozen) return;
                if (value.XSplit > 0) _sheet.SheetView.FreezeColumns(value.XSplit);
                if (value.YSplit > 0) _sheet.SheetView.FreezeRows(value.YSplit);
            }
        }

        public void InsertDataTable(DataTable dataTable, InsertDataTableOptions options)
        {
            var start = _sheet.Cell(options.StartCell);
            int row = 0;
            if (options.ColumnHeaders)
            {
                for (int c = 0; c < dataTable.Columns.Count; c++)
                    start.CellRight(c).Value = dataTable.Columns[c].ColumnName;
                row++;
            }
            foreach (DataRow r in dataTable.Rows)
            {
                for (int c = 0; c < dataTable.Columns.Count; c++)
                    start.CellBelow(row).CellRight(c).Value = XLCellValue.FromObject(r[c] is DBNull ? null : r[c]);
                row++;
            }
        }
    }

    public class CellRange
    {
        private readonly IXLWorksheet _sheet;
        private readonly IXLRange _range;

        internal CellRange(IXLWorksheet sheet, IXLRange range)
        {
            _sheet = sheet;
            _range = range;
        }

        public ExcelCell this[int row, int column] => new ExcelCell(_sheet.Cell(row + 1, column + 1));

        public CellRange GetSubrangeAbsolute(int firstRow, int firstColumn, int lastRow, int lastColumn) =>
            new CellRange(_sheet, _sheet.Range(firstRow + 1, firstColumn + 1, lastRow + 1, lastColumn + 1));

        public bool Merged
        {
            get => _range.IsMerged();
            set { if (value) _range.Merge(); else _range.Unmerge(); }
        }

        // The style's values are copied onto the cells when it is set; later changes to the
        // CellStyle object do not reach cells styled before.
        public CellStyle Style
        {
            set => value.ApplyTo(_range.Style);
        }
    }

    public class ExcelCell
    {
        private readonly IXLCell _cell;

        internal ExcelCell(IXLCell cell) => _cell = cell;

        public object Value
        {
            get
            {
                var v = _cell.Value;
                if (v.IsBlank) return null;
                if (v.IsNumber) return v.GetNumber();
                if (v.IsBoolean) return v.GetBoolean();
                if (v.IsDateTime) return v.GetDateTime();
                return v.IsText ? v.GetText() : v.ToString();
            }
            set => _cell.Value = XLCellValue.FromObject(value);
        }
    }

    public class ExcelColumnCollection
    {
        private readonly IXLWorksheet _sheet;

        internal ExcelColumnCollection(IXLWorksheet sheet) => _sheet = sheet;

        public ExcelColumn this[int index] => new ExcelColumn(_sheet.Column(index + 1));
    }

    public class ExcelColumn
    {
        private readonly IXLColumn _column;

        internal ExcelColumn(IXLColumn column) => _column = column;

        public void AutoFit() => _column.AdjustToContents();
    }

    public enum HorizontalAlignmentStyle { General, Left, Center, Right, CenterAcross }

    public enum UnderlineStyle { None, Single, Double }

    public class ExcelFont
    {
        public int Weight { get; set; } = 400;
        public UnderlineStyle UnderlineStyle { get; set; }
    }

    public class CellStyle
    {
        public ExcelFont Font { get; } = new ExcelFont();
        public bool WrapText { get; set; }
        public HorizontalAlignmentStyle HorizontalAlignment { get; set; }

        internal void ApplyTo(IXLStyle style)
        {
            style.Font.Bold = Font.Weight >= 700;
            style.Font.Underline = Font.UnderlineStyle == UnderlineStyle.Single ? XLFontUnderlineValues.Single
                : Font.UnderlineStyle == UnderlineStyle.Double ? XLFontUnderlineValues.Double : XLFontUnderlineValues.None;
            style.Alignment.WrapText = WrapText;
            style.Alignment.Horizontal = HorizontalAlignment == HorizontalAlignmentStyle.Left ? XLAlignmentHorizontalValues.Left
                : HorizontalAlignment == HorizontalAlignmentStyle.Center ? XLAlignmentHorizontalValues.Center
                : HorizontalAlignment == HorizontalAlignmentStyle.Right ? XLAlignmentHorizontalValues.Right
                : HorizontalAlignment == HorizontalAlignmentStyle.CenterAcross ? XLAlignmentHorizontalValues.CenterContinuous
                : XLAlignmentHorizontalValues.General;
        }
    }

    public class InsertDataTableOptions
    {
        // startCell names the top-left cell of the table, e.g. "A4".
        public InsertDataTableOptions(string startCell) => StartCell = startCell;

        public string StartCell { get; }
        public bool ColumnHeaders { get; set; }
    }

    public enum PanesState { None, Split, Frozen }

    public enum PanePosition { TopLeft, TopRight, BottomLeft, BottomRight }

    public class WorksheetPanes
    {
        // xSplit columns and ySplit rows stay in place. A frozen pane's scrolling part starts
        // right after them, so topLeftCell and activePane follow from the split.
        public WorksheetPanes(PanesState state, int xSplit, int ySplit, string topLeftCell, PanePosition activePane)
        {
            State = state;
            XSplit = xSplit;
            YSplit = ySplit;
        }

        public PanesState State { get; }
        public int XSplit { get; }
        public int YSplit { get; }
    }
}
