/*
 * Loads a comma-separated file into a table of string columns and opens the schema editor on it.
 * Only if the dialog returns OK is the schema read back from schemaPath and the table exported
 * with the exporter type that schema names. The export uses whatever is in that file once the
 * dialog has closed. Exit codes are 2 for missing arguments, 1 when the dialog is not confirmed
 * and 0 after an export.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Brilerex.Utilities.DataExport;

namespace ExportExample
{
    /// <summary>
    /// Example of the data-export library: ExportExample CSVFILE [SCHEMAFILE] [OUTPUTFILE].
    /// Reads the CSV file (first line: column names) into a table, lets the schema editor edit the schema
    /// (default CSVFILE.schema.xml), and after OK exports the table as the schema says (default CSVFILE.export.txt).
    /// </summary>
    static class Program
    {
        [STAThread]
        static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: ExportExample CSVFILE [SCHEMAFILE] [OUTPUTFILE]");
                return 2;
            }
            string csvPath = Path.GetFullPath(args[0]);
            // ChangeExtension replaces only the last extension, so "C:\d\data.csv" gives
            // "C:\d\data.schema.xml" and "C:\d\data.export.txt". Paths given as arguments are used
            // as typed, possibly relative.
            string schemaPath = args.Length > 1 ? args[1] : Path.ChangeExtension(csvPath, ".schema.xml");
            string outputPath = args.Length > 2 ? args[2] : Path.ChangeExtension(csvPath, ".export.txt");

            DataTable table = new DataTable(Path.GetFileNameWithoutExtension(csvPath));
            string[] lines = File.ReadAllLines(csvPath);
            // The first line supplies the column names, each trimmed. Every column is typed
            // string, so all cell values stay text.
            foreach (string column in lines[0].Split(','))
            {
                table.Columns.Add(column.Trim(), typeof(string));
            }
            for (int i = 1; i < lines.Length; i++)
            {
                // Lines that are empty or only whitespace are skipped rather than added as empty
                // rows.
                if (lines[i].Trim().Length > 0)
                {
                    // The fields fill columns in order. A line with fewer fields leaves the
                    // remaining columns null, while one with more fields than columns makes
                    // Rows.Add throw.
                    table.Rows.Add(lines[i].Split(','));
                }
            }

            Application.EnableVisualStyles();
            // The using block disposes the editor as soon as the dialog closes, before the schema
            // file is read.
            using (ExportSchemaEditor editor = new ExportSchemaEditor(schemaPath, table))
            {
                if (editor.ShowDialog() != DialogResult.OK)
                {
                    return 1;
                }
            }

            DataExportSchema schema = new DataExportSchema();
            schema.Load(schemaPath);
            IDataExporter exporter = DataExporterFactory.CreateExporter(schema.DataExportType, schema);
            exporter.IncludeColumnHeaders = true;
            exporter.IncludeSectionHeaders = true;
            exporter.IncludeLineMarker = true;
            exporter.SetDataSource(table);
            exporter.Export(outputPath);
            Console.WriteLine("schema: " + schemaPath);
            Console.WriteLine("export: " + outputPath);
            return 0;
        }
    }
}
