/*
 * Copies a source table, reshapes it according to an export schema, and turns field values into
 * text for exporters derived from this class. SetDataSource and the ExportSchema setter both call
 * AdjustDataSource. It keeps the copied table first in a shared DataSet under the name
 * DefaultTable, then adds one table per section that has grouping fields, holding one row per
 * distinct key. A derived Export asks GetDataTableForSection for each section's rows and
 * FormatValue for each cell, so the source and schema should be set before exporting. The three
 * Include flags are only stored here, for derived classes to read.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Data;
using System.Security;

namespace Brilerex.Utilities.DataExport
{
    /// <summary>
    /// Provides the base class for tabular data exports.
    /// </summary>
    public abstract class AbstractDataExporter : IDataExporter
    {
        private DataExportSchema exportSchema;
        /// <summary>
        /// After AdjustDataSource runs, it holds the base table at index 0, followed by one grouped
        /// table per grouping section.
        /// </summary>
        private DataSet dataSource = new DataSet("DataSource");
        
        /// <summary>
        /// This flag and the two below are read only by derived exporters; nothing in this class
        /// changes its output because of them.
        /// </summary>
        private bool includeColumnHeaders;
        private bool includeSectionHeaders;
        private bool includeLineMarker;

        /// <summary>
        /// Initializes a new instance of the <see cref="AbstractDataExporter"/> class.
        /// </summary>
        /// <param name="schema">The export schema.</param>
        protected AbstractDataExporter(DataExportSchema schema)
        {
            exportSchema = schema;
        }

        /// <summary>
        /// Sets the source data table.
        /// </summary>
        /// <param name="table">The data table.</param>
        public void SetDataSource(DataTable table)
        {
            // Replaces any earlier source along with its grouped tables. A copy is stored so the
            // caller's table stays out of this DataSet: a table can belong to only one DataSet,
            // and AdjustDataSource renames the stored one. A null table throws at Copy.
            this.dataSource.Tables.Clear();
            this.dataSource.Tables.Add(table.Copy());
            AdjustDataSource();
        }

        /// <summary>
        /// Gets or sets the export schema.
        /// </summary>
        /// <value>The schema.</value>
        public DataExportSchema ExportSchema
        {
            get
            {
                return exportSchema;
            }
            set
            {
                exportSchema = value;
                // Rebuilds the grouped tables for the new schema from the base table. A null
                // schema leaves the tables built for the previous schema in place.
                AdjustDataSource();
            }
        }

        /// <summary>
        /// A value indicating whether the column headers should be exported.
        /// </summary>
        public bool IncludeColumnHeaders
        {
            get
            {
                return includeColumnHeaders;
            }
            set
            {
                includeColumnHeaders = value;
            }
        }

        /// <summary>
        /// A value indicating whether the section header should be exported.
        /// </summary>
        public bool IncludeSectionHeaders
        {
            get
            {
                return includeSectionHeaders;
            }
            set
            {
                includeSectionHeaders = value;
            }
        }

        /// <summary>
        /// A value indicating whether the line marker should be exported.
        /// </summary>
        public bool IncludeLineMarker
        {
            get
            {
                return includeLineMarker;
            }
            set
            {
                includeLineMarker = value;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the data export is allowed.
        /// </summary>
        /// <value>
        /// <c>true</c> if the data export is allowed; otherwise, <c>false</c>.
        /// </value>
        public bool IsExportAllowed
        {
            get
            {
                // Only the schema is checked. An exporter with no data source still counts as
                // allowed and simply exports no rows.
                if (exportSchema != null)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Exports the data to the given file path.
        /// </summary>
        /// <param name="fullFilePath">The full file path.</param>
        public abstract bool Export(string fullFilePath);

        /// <summary>
        /// Gets the data table for export section.
        /// </summary>
        /// <param name="section">The export section.</param>
        /// <returns>The datatable for the specified section.</returns>
        protected DataTable GetDataTableForSection(ExportSection section)
        {
            DataTable table = new DataTable();
            // With no source set, this returns a new empty table, so callers get no rows rather
            // than null.
            if (this.dataSource != null && this.dataSource.Tables.Count > 0)
            {
                // A grouped table built for this section carries the section's name. Otherwise the
                // base table at index 0 is used, and every section without grouping fields shares
                // it.
                if (this.dataSource.Tables.Contains(section.Name))
                {
                    table = this.dataSource.Tables[section.Name];
                }
                else
                {
                    table = this.dataSource.Tables[0];
                }
            }
            return table;
        }

        /// <summary>
        /// Formats the value according to the schema settings.
        /// </summary>
        /// <param name="value">The value to format.</param>
        /// <param name="field">The export field.</param>
        /// <param name="isHeader">true if the value is the column header; otherwise, false.</param>
        /// <param name="isFixedWidth">true if the value will be exported using fixed width; otherwise, false.</param>
        protected string FormatValue(object value, ExportField field, bool isHeader, bool isFixedWidth)
        {
            StringBuilder result = new StringBuilder();

            string formattedValue = string.Empty;

            // The runtime type of the cell picks the branch. The value must not be null, because
            // GetType is called on it. Any type not listed here, such as DBNull from an empty
            // cell, long or short, leaves the text empty.
            if (value.GetType() == typeof(bool)
                || value.GetType() == typeof(byte)
                || value.GetType() == typeof(char)
                || value.GetType() == typeof(int)
                || value.GetType() == typeof(object)
                || value.GetType() == typeof(float)
                || value.GetType() == typeof(string)
                )
            {
                formattedValue = value.ToString();
            }
            else if (value.GetType() == typeof(decimal))
            {
                decimal decimalValue = (decimal)value;
                // CurrentInfo may be read-only, so a clone is edited. Only the decimal and group
                // separators change; currency formats such as C use their own separators and keep
                // the culture's.
                NumberFormatInfo nfi = (NumberFormatInfo)NumberFormatInfo.CurrentInfo.Clone();
                nfi.NumberDecimalSeparator = ExportSchema.DecimalSymbol.ToString();
                nfi.NumberGroupSeparator = ExportSchema.GroupingSymbol.ToString();
                if (string.IsNullOrEmpty(field.Style.FormatString))
                {
                    // The default G format never groups digits, so only the decimal symbol shows.
                    // Example: 1234.5 with DecimalSymbol ',' gives 1234,5.
                    formattedValue = decimalValue.ToString(nfi);
                }
                else
                {
                    // Example: 1234.5m with FormatString N2, DecimalSymbol ',' and GroupingSymbol
                    // '.' gives 1.234,50.
                    formattedValue = decimalValue.ToString(field.Style.FormatString, nfi);
                }
            }
            else if (value.GetType() == typeof(double))
            {
                double doubleValue = (double)value;
                NumberFormatInfo nfi = (NumberFormatInfo)NumberFormatInfo.CurrentInfo.Clone();
                nfi.NumberDecimalSeparator = ExportSchema.DecimalSymbol.ToString();
                nfi.NumberGroupSeparator = ExportSchema.GroupingSymbol.ToString();
                if (string.IsNullOrEmpty(field.Style.FormatString))
                {
                    formattedValue = doubleValue.ToString(nfi);
                }
                else
                {
                    formattedValue = doubleValue.ToString(field.Style.FormatString, nfi);
                }
            }
            else if (value.GetType() == typeof(DateTime))
            {
                // Without a format string, the current culture's default date text is used. With
                // one, the invariant culture is used, so month and day names come out in English
                // whatever the machine's culture.
                if (string.IsNullOrEmpty(field.Style.FormatString))
                {
                    formattedValue = value.ToString();
                }
                else
                {
                    DateTime dtValue = (DateTime)value;
                    formattedValue = dtValue.ToString(field.Style.FormatString, DateTimeFormatInfo.InvariantInfo);
                }
            }

            // The text goes through a composite format item. Only fixed width adds an alignment to
            // it, so delimited values keep their own length.
            string format = "{0";
            if (isFixedWidth)
            {
                int width = field.Style.Width;
                // Two characters are held back for the quotes added at the end, so a quoted data
                // cell and its unquoted header both take exactly Width characters. With Width 10,
                // data is padded to 8 and then quoted.
                if (field.Style.Quoted && !isHeader)
                {
                    width -= 2;
                }
                // Truncate value in order not to exceed the specified width.
                if (formattedValue.Length > width)
                {
                    formattedValue = formattedValue.Substring(0, width);
                }
                format += ",";
                // A negative alignment in the format item pads on the right, which left-aligns. A
                // positive one pads on the left, and Right takes that path.
                switch (field.Style.Alignment)
                {
                    case TextAlign.Left:
                        format += "-";
                        break;
                    case TextAlign.Center:
                        // Centering pads by hand, after which the format item adds nothing because
                        // the text already fills the width. Example: width 10 and "abc" leave 7
                        // spaces, 3 on each side plus the odd one in front, giving 4 spaces, abc,
                        // then 3 spaces.
                        int spaces = (width - formattedValue.Length);
                        if (spaces > 0)
                        {
                            int centerStart = spaces / 2;
                            int alterSpace = spaces % 2;
                            string spaceFill = string.Empty;
                            spaceFill = spaceFill.PadLeft(centerStart, ' ');
                            if (alterSpace == 1)
                            {
                                formattedValue = ' ' + spaceFill + formattedValue + spaceFill;
                            }
                            else
                            {
                                formattedValue = spaceFill + formattedValue + spaceFill;
                            }
                        }
                        break;
                    default:
                        break;
                }
                format += width;
            }
            format += "}";
            result.AppendFormat(format, formattedValue);
            string r = result.ToString();
            // Headers are never quoted. The quote character goes around the already padded text,
            // outside the reduced width.
            if (field.Style.Quoted && !isHeader)
            {
                r = ExportSchema.QuoteCharacter + r + ExportSchema.QuoteCharacter;
            }
            return r;
        }

        /// <summary>
        /// Rebuilds the grouped tables from the base table at index 0, and does nothing until both
        /// a schema and a source are set. Clearing and re-adding the base table keeps it at index
        /// 0, so a rerun after a schema change starts from the same rows and drops the earlier
        /// grouped tables.
        /// </summary>
        private void AdjustDataSource()
        {
            if (this.exportSchema != null && this.dataSource != null && this.dataSource.Tables.Count > 0)
            {
                DataTable baseTable = this.dataSource.Tables[0];
                this.dataSource.Tables.Clear();
                baseTable.TableName = "DefaultTable";
                this.dataSource.Tables.Add(baseTable);
                foreach (ExportSection section in this.exportSchema.Sections)
                {
                    // Only a List<DataSetField> with at least one entry groups a section. Any
                    // other collection type gives null here, and that section falls back to the
                    // base table.
                    List<DataSetField> groupingFields = section.GroupingFields as List<DataSetField>;
                    if (groupingFields != null && groupingFields.Count > 0)
                    {
                        // Named after the section so GetDataTableForSection finds it. Each section
                        // name must be unique and must differ from DefaultTable, since adding a
                        // duplicate table name to the DataSet throws.
                        DataTable groupedTable = new DataTable(section.Name);
                        foreach (ExportField exportField in section.Fields)
                        {
                            Type type = typeof(object);

                            // Type codes not listed here, such as Int64 or Single, get an object
                            // column.
                            switch (exportField.DataField.FieldTypeCode)
                            {
                                case TypeCode.String:
                                    type = typeof(string);
                                    break;
                                case TypeCode.Double:
                                    type = typeof(double);
                                    break;
                                case TypeCode.Decimal:
                                    type = typeof(decimal);
                                    break;
                                case TypeCode.Int32:
                                    type = typeof(int);
                                    break;
                                case TypeCode.Boolean:
                                    type = typeof(bool);
                                    break;
                                case TypeCode.DateTime:
                                    type = typeof(DateTime);
                                    break;
                                case TypeCode.Byte:
                                    type = typeof(byte);
                                    break;
                                case TypeCode.Char:
                                    type = typeof(char);
                                    break;
                                default:
                                    type = typeof(object);
                                    break;
                            }
                            // Columns are named by ValueFieldId, and FillGroupingTable copies the
                            // base table's column of the same name, so the base table needs such a
                            // column for every field.
                            DataColumn column = new DataColumn(exportField.ValueFieldId, type);
                            column.Caption = exportField.ColumnHeader;
                            groupedTable.Columns.Add(column);
                        }

                        if (groupedTable.Columns.Count > 0)
                        {
                            // Each grouping field's DataField has to name one of the columns just
                            // created. Once set as the primary key, those columns refuse DBNull,
                            // so a base row with an empty key value throws when it is added.
                            DataColumn[] primaryKey = new DataColumn[groupingFields.Count];
                            for (int i = 0; i < groupingFields.Count; i++)
                            {
                                primaryKey[i] = groupedTable.Columns[groupingFields[i].DataField];
                            }
                            groupedTable.PrimaryKey = primaryKey;
                        }
                        FillGroupingTable(baseTable, groupedTable);
                        this.dataSource.Tables.Add(groupedTable);
                    }
                }
            }
        }

        private void FillGroupingTable(DataTable fullDataTable, DataTable groupingTable)
        {
            // The rows are rebuilt from scratch on each call.
            groupingTable.Rows.Clear();
            ArrayList primaryKeyList = new ArrayList(groupingTable.PrimaryKey.Length);
            List<string> columns = new List<string>(groupingTable.PrimaryKey.Length);
            foreach (DataColumn column in groupingTable.PrimaryKey)
            {
                columns.Add(column.ColumnName);
            }

            foreach (DataRow row in fullDataTable.Rows)
            {
                // The list is reused for every row, so it is emptied before this row's key values
                // are collected.
                primaryKeyList.Clear();
                DataRow newRow = groupingTable.NewRow();
                foreach (DataColumn column in groupingTable.Columns)
                {
                    object value = row[column.ColumnName];
                    newRow[column.ColumnName] = value;
                    if (columns.Contains(column.ColumnName))
                    {
                        primaryKeyList.Add(value);
                    }
                }
                // Rows.Find searches by primary key, so the first base row with a given key is
                // kept and later ones are dropped, with no aggregation of the other columns.
                // Example: base rows (A,1), (A,2), (B,3) grouped on the first column give (A,1)
                // and (B,3).
                DataRow foundRow = groupingTable.Rows.Find(primaryKeyList.ToArray());
                if (foundRow == null)
                {
                    groupingTable.Rows.Add(newRow);
                }
            }
        }
    }
}
