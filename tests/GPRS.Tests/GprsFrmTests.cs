/*
 * Tests GprsFrm's formula and calibration lookups from the ini file, the parsing of a header frame
 * and a data frame into GprsFrm.ds, and the NPOI export of that DataSet to an .xls workbook.
 * CreateForm points INIPath at a new Frames.Ini file before constructing the form and forces the
 * handle, so the form starts from the test's channel definitions.
 */
using System;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using GPRSFrm;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;

namespace GPRS.Tests
{
    public class GprsFrmTests
    {
        static T Field<T>(object form, string name)
        {
            return (T)typeof(GprsFrm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        static GprsFrm CreateForm()
        {
            GprsFrm.INIPath = Frames.Ini();
            GprsFrm form = new GprsFrm();
            IntPtr handle = form.Handle;
            return form;
        }

        [Fact]
        public void FormulaIsEvaluatedOnTheReading()
        {
            // The reading takes the place of AD in the formula, so 250 × 0.1 gives "25". A
            // non-numeric reading throws FormatException.
            Assert.Equal("25", GprsFrm.GetJZData("250", "AD*0.1"));
            Assert.Throws<FormatException>(() => GprsFrm.GetJZData("x", "AD"));
        }

        [Fact]
        public void CalibrationConsultsEveryPairUpToTheLast()
        {
            GprsFrm.INIPath = Frames.Ini();
            // Channel 4 has two pairs: readings 1 and 2 map to their labels, and 3, which matches
            // neither, gives an empty string.
            Assert.Equal("低", GprsFrm.GetJZVal("1", "4", 2));
            Assert.Equal("高", GprsFrm.GetJZVal("2", "4", 2));
            Assert.Equal("", GprsFrm.GetJZVal("3", "4", 2));
        }

        [Fact]
        public void HeaderThenDataFramesFillTheTable()
        {
            using (GprsFrm form = CreateForm())
            {
                // Three pairs follow the header. Their second bytes 1, 3 and 4 select the ini
                // sections. Per the asserted titles, a non-zero first byte is appended to the
                // channel name, and a non-empty DANWEI is added in brackets.
                form.AnalyzeBytes(Frames.Header(2, 1, 1, 0, 3, 2, 4));
                Assert.Equal("2", Field<Label>(form, "lb_count").Text);
                Assert.Equal("3", Field<Label>(form, "lb_sensor_count").Text);
                Assert.Equal(new[] { "温度1(℃)", "气压", "水位2" }, form.titleArr);
                Assert.Equal(new[] { 2, 4, 2 }, form.DATALOGNArr);
                DataTable table = GprsFrm.ds.Tables[0];
                // Five columns: one for the id, one for the time, and one per channel.
                Assert.Equal(5, table.Columns.Count);

                // Two 12-byte records, each 4 date bytes followed by 2 + 4 + 2 value bytes as
                // DATALOGN gives. In the first record, 0x012C = 300 becomes 30, 0x000186A0 =
                // 100000 becomes 1000, and 0x0002 becomes the label for 2.
                byte[] frame = Frames.WithCrc(
                    0x35, 7, 8, 9, 0x01, 0x2C, 0x00, 0x01, 0x86, 0xA0, 0x00, 0x02,
                    0x35, 7, 8, 10, 0x00, 0x64, 0x00, 0x00, 0x00, 0x64, 0x00, 0x01);
                // With batchSize 3 and count at 1, the frame adds no rows and count stays 1. With
                // batchSize 2 and id reset to 1, the two records are written with ids 1 and 2, and
                // count returns to 0.
                typeof(GprsFrm).GetField("batchSize", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, 3);
                GprsFrm.count = 1;
                form.AnalyzeBytes(frame);
                Assert.Equal(0, table.Rows.Count);
                Assert.Equal(1, GprsFrm.count);

                typeof(GprsFrm).GetField("batchSize", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(form, 2);
                GprsFrm.id = 1;
                form.AnalyzeBytes(frame);
                Assert.Equal(0, GprsFrm.count);
                Assert.Equal(2, table.Rows.Count);
                Assert.Equal(new object[] { "1", "2020-5-7 8:9", "30", "1000", "高" }, table.Rows[0].ItemArray);
                Assert.Equal(new object[] { "2", "2020-5-7 8:10", "10", "1", "低" }, table.Rows[1].ItemArray);
            }
        }

        [Fact]
        public void ExportWritesTitleHeadingsAndRowsToAnXlsWorkbook()
        {
            using (GprsFrm form = CreateForm())
            {
                DataTable table = new DataTable("Table");
                foreach (string c in new[] { "id", "time", "channel1" })
                    table.Columns.Add(c, typeof(string));
                table.Rows.Add("编号", "时间", "温度(℃)");
                table.Rows.Add("1", "2020-5-7 8:9", "30");
                table.Rows.Add("2", "2020-5-7 8:10", "10");
                GprsFrm.ds = new DataSet();
                GprsFrm.ds.Tables.Add(table);
                string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xls");

                form.ExportMyExcel(path);

                using (FileStream stream = File.OpenRead(path))
                {
                    ISheet sheet = new HSSFWorkbook(stream).GetSheet("历史数据1");
                    Assert.Equal("历史数据表", sheet.GetRow(0).GetCell(0).StringCellValue);
                    // The title is merged across row 0 from column 0 to column 2, one column per
                    // DataTable column. The DataTable's first row becomes row 1 and the data
                    // follows from row 2.
                    Assert.Equal("0:0,0:2", sheet.GetMergedRegion(0).FirstRow + ":" + sheet.GetMergedRegion(0).LastRow + "," + sheet.GetMergedRegion(0).FirstColumn + ":" + sheet.GetMergedRegion(0).LastColumn);
                    Assert.Equal("温度(℃)", sheet.GetRow(1).GetCell(2).StringCellValue);
                    Assert.Equal("2020-5-7 8:10", sheet.GetRow(3).GetCell(1).StringCellValue);
                    // NPOI column widths are in 1/256 of a character, so 4096 is 16 characters.
                    Assert.Equal(4096, sheet.GetColumnWidth(1));
                    Assert.True(sheet.GetRow(0).GetCell(0).CellStyle.GetFont(sheet.Workbook).IsBold);
                }
            }
        }
    }
}
