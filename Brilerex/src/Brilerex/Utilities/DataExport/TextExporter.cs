/*
 * Writes each schema section to a file as lines of text, either padded to fixed widths or joined
 * by the schema's delimiter, depending on the ExportType given at construction. The public Export
 * opens the file and stores the writer in a field. For each section it writes an optional header
 * line, then passes the section's table to the private Export, which writes through that field.
 * The writer is closed before returning, even when writing fails.
 */
using System;
using System.Text;
using System.Data;
using System.IO;
using System.Security;

namespace Brilerex.Utilities.DataExport
{
    internal class TextExporter : AbstractDataExporter
    {
        /// <summary>
        /// Set only by the public Export and used by the private one. After an export it refers to
        /// a closed writer.
        /// </summary>
        private StreamWriter writer;
        private ExportType exportType;

        public TextExporter(DataExportSchema schema, ExportType type)
            : base(schema)
        {
            exportType = type;
        }

        public override bool Export(string fullFilePath)
        {
            // An empty path or a missing schema throws, while the file-open failures caught below
            // return false instead.
            if (string.IsNullOrEmpty(fullFilePath))
            {
                throw new InvalidOperationException("Invalid file path.");
            }
            
            if(!IsExportAllowed)
            {
                throw new InvalidOperationException("Unknown schema.");
            }

            FileStream fileStream;
            try
            {
                 // FileMode.Create makes a new file or truncates an existing one. Only the three
                 // exceptions caught here become false; others, such as
                 // UnauthorizedAccessException, propagate.
                 fileStream = new FileStream(fullFilePath, FileMode.Create);
            }
            catch (SecurityException)
            {
                return false;
            }
            catch (DirectoryNotFoundException)
            {
                return false;
            }
            catch (PathTooLongException)
            {
                return false;
            }
            

            writer = new StreamWriter(fileStream, ExportSchema.Encoding);
            try
            {
                // Sections are written to the same file in schema order. A grouped section gets
                // its grouped table, and any other section gets the base table.
                foreach (ExportSection section in ExportSchema.Sections)
                {
                    if(IncludeSectionHeaders)
                    {
                        writer.WriteLine(section.Header.Value);
                    }
                    DataTable table = GetDataTableForSection(section);
                    this.Export(table, section, IncludeColumnHeaders);
                }
            }
            finally
            {
                // Closing the writer flushes it and closes the underlying stream, so the second Close
                // finds it already closed and has no effect. Both are closed on an error too.
                writer.Close();
                fileStream.Close();
            }
            return true;
        }

        private void Export(DataTable table, ExportSection exportSection, bool writeFieldHeaders)
        {
            if (writeFieldHeaders)
            {
                StringBuilder builder = new StringBuilder();

                // Headers use the full Width and are never quoted. In delimited mode the delimiter
                // goes between fields only, so headers a, b and c with ';' give a;b;c.
                for (int i = 0; i < exportSection.Fields.Count; i++)
                {
                    ExportField field = exportSection.Fields[i];
                    if (exportType == ExportType.FixedWidth)
                    {
                        builder.Append(this.FormatValue(field.ColumnHeader, field, true, true));
                    }
                    else
                    {
                        builder.Append(this.FormatValue(field.ColumnHeader, field, true, false));
                    }

                    if (exportType == ExportType.Delimited
                        && i < (exportSection.Fields.Count - 1))
                    {
                        builder.Append(ExportSchema.Delimiter);
                    }
                }
                string marker = string.Empty;
                if (IncludeLineMarker)
                {
                    // The header line is shifted by as many spaces as the marker has characters,
                    // so it lines up with data rows that start with the marker.
                    marker = marker.PadLeft(exportSection.Marker.Length, ' ');
                }
                string columnsLine = marker + builder.ToString();
                writer.WriteLine(columnsLine);
            }

            foreach (DataRow row in table.Rows)
            {
                StringBuilder builder = new StringBuilder();

                for (int i = 0; i < exportSection.Fields.Count; i++)
                {
                    ExportField field = exportSection.Fields[i];
                    // Each field is resolved through the schema's DataSetFields by ValueFieldId,
                    // and the row's column named by that entry's DataField is read. A row without
                    // that column exports an empty string for the field.
                    DataSetField dsField = ExportSchema.DataSetFields[field.ValueFieldId];
                    object value = string.Empty;
                    
                    if (row.Table.Columns.Contains(dsField.DataField))
                    {
                        value = row[dsField.DataField];
                    }

                    if (exportType == ExportType.FixedWidth)
                    {
                        builder.Append(FormatValue(value, field, false, true));
                    }
                    else
                    {
                        builder.Append(FormatValue(value, field, false, false));
                    }

                    if (exportType == ExportType.Delimited
                        && i < (exportSection.Fields.Count - 1))
                    {
                        builder.Append(ExportSchema.Delimiter);
                    }
                }

                string rowData = builder.ToString();
                // An empty or null marker leaves rows unprefixed, even when IncludeLineMarker is
                // on.
                if (IncludeLineMarker && !string.IsNullOrEmpty(exportSection.Marker))
                {
                    rowData = exportSection.Marker + rowData;
                }
                if (writer != null)
                {
                    writer.WriteLine(rowData);   
                }
            }
        }
    }
}
