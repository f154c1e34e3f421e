// Stand-in for the MyXls library (org.in2bits.MyXls), which no registry serves: only the members that
// GprsFrm.ExportMyExcel calls. The document is kept in memory and Save writes a real .xls through NPOI (HSSF).
using System;
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace org.in2bits.MyXls
{
    public enum HorizontalAlignments { Default, Centered }

    public enum VerticalAlignments { Default, Centered }

    /// <summary>A colour of the workbook's palette, by its index.</summary>
    public class PaletteColor
    {
        internal readonly short Index;

        internal PaletteColor(short index)
        {
            Index = index;
        }
    }

    public static class Colors
    {
        public static readonly PaletteColor Black = new PaletteColor(8);
        public static readonly PaletteColor Red = new PaletteColor(10);
        public static readonly PaletteColor Default2F = new PaletteColor(0x2F);
    }

    public class Font
    {
        public string FontName = "Arial";
        public bool Bold;
        /// <summary>Height in 1/20 point.</summary>
        public ushort Height = 200;
    }

    /// <summary>A cell format; line styles are Excel's (1 = thin), Pattern 1 is a solid fill.</summary>
    public class XF
    {
        public HorizontalAlignments HorizontalAlignment;
        public VerticalAlignments VerticalAlignment;
        public bool UseBorder;
        public bool UseProtection;
        public bool TextWrapRight;
        public ushort TopLineStyle, BottomLineStyle, LeftLineStyle, RightLineStyle;
        public PaletteColor TopLineColor = Colors.Black, BottomLineColor = Colors.Black, LeftLineColor = Colors.Black, RightLineColor = Colors.Black;
        public ushort Pattern;
        public PaletteColor PatternColor = Colors.Black, PatternBackgroundColor = Colors.Black;
        public readonly Font Font = new Font();

        internal ICellStyle CreateStyle(IWorkbook book)
        {
            ICellStyle style = book.CreateCellStyle();
            style.Alignment = HorizontalAlignment == HorizontalAlignments.Centered ? NPOI.SS.UserModel.HorizontalAlignment.Center : NPOI.SS.UserModel.HorizontalAlignment.General;
            style.VerticalAlignment = VerticalAlignment == VerticalAlignments.Centered ? NPOI.SS.UserModel.VerticalAlignment.Center : NPOI.SS.UserModel.VerticalAlignment.Bottom;
            style.BorderTop = (BorderStyle)TopLineStyle;
            style.TopBorderColor = TopLineColor.Index;
            style.BorderBottom = (BorderStyle)BottomLineStyle;
            style.BottomBorderColor = BottomLineColor.Index;
            style.BorderLeft = (BorderStyle)LeftLineStyle;
            style.LeftBorderColor = LeftLineColor.Index;
            style.BorderRight = (BorderStyle)RightLineStyle;
            style.RightBorderColor = RightLineColor.Index;
            style.FillPattern = (FillPattern)Pattern;
            style.FillForegroundColor = PatternColor.Index;
            style.FillBackgroundColor = PatternBackgroundColor.Index;
            style.WrapText = TextWrapRight;
            IFont font = book.CreateFont();
            font.FontName = Font.FontName;
            font.IsBold = Font.Bold;
            font.FontHeight = Font.Height;
            style.SetFont(font);
            return style;
        }
    }

    public class XlsDocument
    {
        private readonly Workbook workbook = new Workbook();

        public string FileName { get; set; }

        public Workbook Workbook
        {
            get { return workbook; }
        }

        public XF NewXF()
        {
            return new XF();
        }

        /// <summary>Writes the workbook to fileName as a BIFF8 .xls file.</summary>
        public void Save(string fileName)
        {
            HSSFWorkbook book = new HSSFWorkbook();
            Dictionary<XF, ICellStyle> styles = new Dictionary<XF, ICellStyle>();
            foreach (Worksheet worksheet in workbook.Worksheets.Items)
            {
                ISheet sheet = book.CreateSheet(worksheet.Name);
                foreach (ColumnInfo info in worksheet.ColumnInfos)
                {
                    for (int col = info.ColumnIndexStart; col <= info.ColumnIndexEnd; col++)
                    {
                        sheet.SetColumnWidth(col, info.Width);
                    }
                }
                foreach (MergeArea area in worksheet.MergeAreas)
                {
                    sheet.AddMergedRegion(new CellRangeAddress(area.RowMin - 1, area.RowMax - 1, area.ColMin - 1, area.ColMax - 1));
                }
                foreach (Cell c in worksheet.Cells.Items)
                {
                    IRow row = sheet.GetRow(c.Row - 1) ?? sheet.CreateRow(c.Row - 1);
                    ICell cell = row.CreateCell(c.Column - 1);
                    if (c.Value is double || c.Value is int || c.Value is long || c.Value is float || c.Value is decimal)
                        cell.SetCellValue(Convert.ToDouble(c.Value));
                    else if (c.Value != null && c.Value != DBNull.Value)
                        cell.SetCellValue(c.Value.ToString());
                    if (c.Format != null)
                    {
                        ICellStyle style;
                        if (!styles.TryGetValue(c.Format, out style))
                        {
                            style = c.Format.CreateStyle(book);
                            styles.Add(c.Format, style);
                        }
                        cell.CellStyle = style;
                    }
                }
            }
            using (FileStream stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
            {
                book.Write(stream);
            }
        }
    }

    public class Workbook
    {
        private readonly Worksheets worksheets = new Worksheets();

        public Worksheets Worksheets
        {
            get { return worksheets; }
        }
    }

    public class Worksheets
    {
        internal readonly List<Worksheet> Items = new List<Worksheet>();

        public Worksheet Add(string name)
        {
            Worksheet sheet = new Worksheet(name);
            Items.Add(sheet);
            return sheet;
        }
    }

    public class Worksheet
    {
        internal readonly string Name;
        internal readonly List<MergeArea> MergeAreas = new List<MergeArea>();
        internal readonly List<ColumnInfo> ColumnInfos = new List<ColumnInfo>();
        private readonly Cells cells = new Cells();

        internal Worksheet(string name)
        {
            Name = name;
        }

        public Cells Cells
        {
            get { return cells; }
        }

        public void AddMergeArea(MergeArea area)
        {
            MergeAreas.Add(area);
        }

        public void AddColumnInfo(ColumnInfo info)
        {
            ColumnInfos.Add(info);
        }
    }

    /// <summary>A block of cells shown as one; rows and columns count from 1.</summary>
    public class MergeArea
    {
        internal readonly int RowMin, RowMax, ColMin, ColMax;

        public MergeArea(int rowMin, int rowMax, int colMin, int colMax)
        {
            RowMin = rowMin;
            RowMax = rowMax;
            ColMin = colMin;
            ColMax = colMax;
        }
    }

    /// <summary>The width of a run of columns (counted from 0), in 1/256 of a character.</summary>
    public class ColumnInfo
    {
        public ushort ColumnIndexStart;
        public ushort ColumnIndexEnd;
        public ushort Width;

        public ColumnInfo(XlsDocument doc, Worksheet sheet)
        {
        }
    }

    public class Cells
    {
        internal readonly List<Cell> Items = new List<Cell>();

        /// <summary>Adds a cell at row and column, both counted from 1.</summary>
        public Cell Add(int row, int column, object value, XF format)
        {
            Cell cell = new Cell(row, column, value, format);
            Items.Add(cell);
            return cell;
        }
    }

    public class Cell
    {
        internal readonly int Row, Column;
        internal readonly object Value;
        internal readonly XF Format;

        internal Cell(int row, int column, object value, XF format)
        {
            Row = row;
            Column = column;
            Value = value;
            Format = format;
        }
    }
}
