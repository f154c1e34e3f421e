using System;
using System.Collections.Generic;
using System.IO;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;

namespace Brilerex.Utilities.DataExport
{
    public partial class ExportSchemaEditor : Form
    {
        #region Private fields

        private DataTable fieldsTable;
        private DataTable sectionsTable;

        #region Editor properties

        private DataExportSchema schema;
        private string schemaPath;

        #endregion

        #endregion

        #region Public ctors

        /// <summary>
        /// Creates new export schema editor
        /// </summary>
        public ExportSchemaEditor(string schemaPath, string dataSetName, Dictionary<string, DataSetField> dataSetFields)
            : this()
        {
            if (string.IsNullOrEmpty(schemaPath))
            {
                throw new ArgumentNullException("schemaPath");
            }
            if (string.IsNullOrEmpty(dataSetName))
            {
                throw new ArgumentNullException("dataSetName");
            }
            if (dataSetFields == null)
            {
                // The parameter name passed here is not the name of the argument.
                throw new ArgumentNullException("exportFields");
            }

            //
            // Editor properties
            //

            schema = new DataExportSchema();
            this.schemaPath = schemaPath;

            // A new schema is written to disk right away, so the file exists even if the dialog is
            // cancelled.
            if (File.Exists(schemaPath))
            {
                // Load the existing schema
                schema.Load(schemaPath);
            }
            else // Create new
            {
                schema.DataSetName = dataSetName;
                schema.DataSetFields = dataSetFields;
                schema.Save(schemaPath);
            }
        }

        public ExportSchemaEditor(string schemaPath, DataTable exportTable)
            : this()
        {
            if (string.IsNullOrEmpty(schemaPath))
            {
                throw new ArgumentNullException("schemaPath");
            }
            if (exportTable == null)
            {
                throw new ArgumentNullException("exportTable");
            }

            schema = new DataExportSchema();
            this.schemaPath = schemaPath;

            // If a schema file already exists it is loaded, but its dataset name and fields are
            // then replaced with the table's. This constructor does not write the file; only OK
            // saves it.
            if (File.Exists(schemaPath))
            {
                // Load the existing schema
                schema.Load(schemaPath);
            }
            
            // Create table name
            schema.DataSetName = exportTable.TableName;

            // Create dataset fields
            Dictionary<string, DataSetField> dataSetFields = 
                new Dictionary<string, DataSetField>();

            foreach (DataColumn column in exportTable.Columns)
            {
                // Determine column type
                TypeCode columnType;
                if (column.DataType == typeof(string))
                {
                    columnType = TypeCode.String;
                }
                else if (column.DataType == typeof(double))
                {
                    columnType = TypeCode.Double;
                }
                else if (column.DataType == typeof(decimal))
                {
                    columnType = TypeCode.Decimal;
                }
                else if (column.DataType == typeof(int))
                {
                    columnType = TypeCode.Int32;
                }
                else if (column.DataType == typeof(bool))
                {
                    columnType = TypeCode.Boolean;
                }
                else if (column.DataType == typeof(DateTime))
                {
                    columnType = TypeCode.DateTime;
                }
                else if (column.DataType == typeof(byte))
                {
                    columnType = TypeCode.Byte;
                }
                else if (column.DataType == typeof(char))
                {
                    columnType = TypeCode.Char;
                }
                else
                {
                    // Any column type not matched above is stored as TypeCode.Object.
                    columnType = TypeCode.Object;
                }
    
                // Create dataset field for this column
                DataSetField dataSetField = new DataSetField(
                    column.Caption, // Display name is stored in the column caption;
                    column.ColumnName,
                    columnType,
                    string.Empty);

                // Dictionary.Add throws if two columns give the same key.
                dataSetFields.Add(dataSetField.Name, dataSetField);
            }

            // Create schema fields
            schema.DataSetFields = dataSetFields;
        }

        /// <summary>
        /// Both public constructors chain to this one, so the controls exist before the schema is
        /// set up.
        /// </summary>
        private ExportSchemaEditor()
        {
            InitializeComponent();
        }

        #endregion

        #region Public properties

        public string SchemaFilePath
        {
            get { return schemaPath; }
        }

        #endregion

        #region Private methods

        private void CreateFieldsTable()
        {
            // Create new data table with these columns
            fieldsTable = new DataTable("FieldsTable");
            // Both tables use a fixed culture, so they do not depend on the user's locale
            // settings.
            fieldsTable.Locale = new CultureInfo("en-US", true);
            DataColumn fieldsTableExportField =
                new DataColumn("ExportField", typeof(ExportField));

            // Add the columns to the data table
            fieldsTable.Columns.Add(fieldsTableExportField);
        }

        private void CreateFieldsGridColumns()
        {
            DataGridViewTextBoxColumn name = new DataGridViewTextBoxColumn();
            name.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            name.DataPropertyName = "Name";

            // Add columns to the grid
            fieldsDataGridView.Columns.Add(name);
        }

        private void CreateSectionsTable()
        {
            // Create new data table with these columns
            sectionsTable = new DataTable("SectionTable");
            sectionsTable.Locale = new CultureInfo("en-US", true);
            DataColumn sectionsTableExportSection = 
                new DataColumn("ExportSection", typeof(ExportSection));

            // Add the columns to the data table
            sectionsTable.Columns.Add(sectionsTableExportSection);
        }

        private void CreateSectionsGridColumns()
        {
            DataGridViewTextBoxColumn name = new DataGridViewTextBoxColumn();
            name.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            name.DataPropertyName = "Name";

            // Add columns to the grid
            sectionsDataGridView.Columns.Add(name);
        }

        private void FillDataSetFieldsTree()
        {
            if (schema != null)
            {
                List<string> valueFields = new List<string>();
                // Create nodes for fields
                foreach (KeyValuePair<string, DataSetField> pair in schema.DataSetFields)
                {
                    // The DataField names of all dataset fields are collected for
                    // ValueFieldTypeConverter, which keeps them in a static property.
                    valueFields.Add(pair.Value.DataField);
                    TreeNode node = new TreeNode(pair.Value.Name);
                    node.Name = pair.Value.Name;
                    node.Tag = pair.Value;
                    if (string.IsNullOrEmpty(pair.Value.DisplayGroup))
                    {
                        // Add node 
                        dataSetFieldsTreeView.Nodes.Add(node);
                    }
                    else
                    {
                        // Groups are found by node name, only among top-level nodes. The first
                        // field in a group creates the group node, and later fields in that group
                        // join it.
                        TreeNode[] findGroups =
                            dataSetFieldsTreeView.Nodes.Find(pair.Value.DisplayGroup, false);
                        switch (findGroups.Length)
                        {
                            case 0:
                                TreeNode groupNode = new TreeNode(pair.Value.DisplayGroup);
                                groupNode.Name = pair.Value.DisplayGroup;
                                groupNode.Nodes.Add(node);
                                dataSetFieldsTreeView.Nodes.Add(groupNode);
                                break;
                            case 1:
                                // Add node to group node
                                findGroups[0].Nodes.Add(node);
                                break;
                            // Groups are only created when none is found, so there should never be
                            // more than one.
                            default:
                                // This should never happen!
                                break;
                        }
                    }
                }

                // Save value fields for converters
                ValueFieldTypeConverter.ValueFields = valueFields.ToArray();
            }
        }

        private void FillSectionsComboBox(DataExportSchema exportSchema)
        {
            // This checks the schema field, but the items come from the exportSchema argument.
            if (schema != null)
            {
                // The selected section stays selected when it is still in the schema, so the field
                // buttons keep working on it.
                object selectedSection = sectionComboBox.SelectedItem;

                // Clear items in the combobox
                sectionComboBox.Items.Clear();

                foreach (ExportSection section in exportSchema.Sections)
                {
                    // Add sections to comboBox
                    sectionComboBox.Items.Add(section);
                }
                sectionComboBox.SelectedItem = selectedSection;
            }
        }

        private void FillFieldsTable(ExportSection section)
        {
            // Clear the rows
            fieldsTable.Rows.Clear();

            // Fill fields
            foreach (ExportField field in section.Fields)
            {
                DataRow row = fieldsTable.NewRow();
                row["ExportField"] = field;
                fieldsTable.Rows.Add(row);                
            }
            // The grid runs in virtual mode, so its row count must be set by hand. Cell text comes
            // from CellValueNeeded and not from data binding.
            fieldsDataGridView.RowCount = fieldsTable.Rows.Count;
            fieldsDataGridView.Refresh();
        }

        private void FillSectionsTable(DataExportSchema exportSchema)
        {
            // Clear the rows
            sectionsTable.Rows.Clear();

            // Fill sections
            foreach (ExportSection section in exportSchema.Sections)
            {
                DataRow row = sectionsTable.NewRow();
                row["ExportSection"] = section;
                sectionsTable.Rows.Add(row);
            }
            // The sections grid has one more row than sectionsTable: row 0 is the schema itself,
            // so grid row N shows section N - 1. Every section handler subtracts 1 from the grid
            // row index for this reason.
            sectionsDataGridView.RowCount = sectionsTable.Rows.Count + 1;
            sectionsDataGridView.Refresh();
        }

        #endregion

        #region Event handlers

        private void ExportSchemaEditor_Load(object sender, EventArgs e)
        {
            // The tree and combobox are filled before the tables are created; the fields table is
            // filled only once a section is chosen.
            FillDataSetFieldsTree();
            FillSectionsComboBox(schema);
            // This handler is attached in code here, because the designer does not wire it for
            // fieldPropertyGrid.
            fieldPropertyGrid.PropertyValueChanged
                += new PropertyValueChangedEventHandler(fieldPropertyGrid_PropertyValueChanged);

            // Fill fields grid
            fieldsDataGridView.AutoGenerateColumns = false;
            CreateFieldsTable();

            // Create sections table
            CreateSectionsTable();

            // Create columns
            CreateFieldsGridColumns();
            CreateSectionsGridColumns();

            // Fill tables
            FillSectionsTable(schema);
        }

        private void fieldsDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            // Ignore out of range exception
            if (-1 < e.RowIndex && e.RowIndex < fieldsTable.Rows.Count)
            {
                e.Value = fieldsTable.Rows[e.RowIndex]["ExportField"].ToString();
            }
        }

        private void fieldsDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
        }

        private void sectionsDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            // Row 0 has no section behind it and always shows the schema entry.
            if (0 == e.RowIndex)
            {
                e.Value = "Export schema";
            }
            else if (0 < e.RowIndex)
            {
                // Shift past the schema row: grid row 1 is sectionsTable row 0. With 3 sections
                // the grid has 4 rows and row 3 maps to section 2.
                int section = e.RowIndex - 1;
                e.Value = sectionsTable.Rows[section]["ExportSection"].ToString();
            }
        }

        private void sectionsDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Only the schema row gets its own colours; section rows keep the default style.
            if (0 == e.RowIndex)
            {
                // Make it blue
                e.CellStyle.BackColor = Color.LightBlue;
                e.CellStyle.SelectionBackColor = Color.DarkBlue;
                e.CellStyle.SelectionForeColor = Color.Wheat;
                e.FormattingApplied = true;
            }
        }

        private void fieldsDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            if (fieldsDataGridView.SelectedCells != null && 
                1 == fieldsDataGridView.SelectedCells.Count)
            {
                int row = fieldsDataGridView.SelectedCells[0].RowIndex;

                // Can move up
                if (0 == row)
                {
                    moveFieldUpButton.Enabled = false;
                }
                else
                {
                    moveFieldUpButton.Enabled = true;
                }

                // Can move down
                if ((fieldsTable.Rows.Count - 1) == row)
                {
                    moveFieldDownButton.Enabled = false;
                }
                else
                {
                    moveFieldDownButton.Enabled = true;
                }

                // Get the current export field
                object fieldObject = null;
                // Guards against a selected row index that is past the end of the table after a
                // refill. In that case the property grid is cleared.
                if (row < fieldsTable.Rows.Count)
                {
                    fieldObject = fieldsTable.Rows[row]["ExportField"];
                }
                // Set the item to the property grid
                fieldPropertyGrid.SelectedObject = fieldObject;
            }
        }

        private void sectionsDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            if (sectionsDataGridView.SelectedCells != null &&
                1 == sectionsDataGridView.SelectedCells.Count)
            {
                int row = sectionsDataGridView.SelectedCells[0].RowIndex;

                switch (row)
                {
                    // The schema row cannot be moved or deleted.
                    case 0:
                        // Schema    
                        moveSectionUpButton.Enabled = false;
                        moveSectionDownButton.Enabled = false;
                        deleteSectionButton.Enabled = false;
                        break;
                    case 1:
                        // First section
                        moveSectionUpButton.Enabled = false;
                        moveSectionDownButton.Enabled = true;
                        deleteSectionButton.Enabled = true;
                        break;
                    default:

                        moveSectionUpButton.Enabled = true;

                        // Can move down
                        if (row == sectionsTable.Rows.Count)
                        {
                            moveSectionDownButton.Enabled = false;
                        }
                        else
                        {
                            moveSectionDownButton.Enabled = true;
                        }
                        deleteSectionButton.Enabled = true;
                        break;
                }

                // Get the current export section
                object sectionObject = null;
                // Row 0 puts the whole schema into the property grid, so its separators and
                // symbols can be edited. Section rows also select the same section in the
                // combobox, which refills the fields grid.
                if (row == 0) // Current editor schema
                {
                    sectionObject = schema;
                }
                else if (0 < row && 
                         row <= sectionsTable.Rows.Count) // Current section
                {
                    // Set schema section
                    sectionObject = sectionsTable.Rows[row - 1]["ExportSection"];
                    // Select the section in the combobox
                    sectionComboBox.SelectedItem = sectionObject;                    
                }

                // Set the item to the property grid
                sectionPropertyGrid.SelectedObject = sectionObject;
            }
        }

        private void sectionComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A negative index means nothing is selected, which happens when the items are
            // cleared.
            if (sectionComboBox.SelectedIndex < 0)
            {
                return;
            }

            ExportSection section = 
                sectionComboBox.Items[sectionComboBox.SelectedIndex] as ExportSection;

            FillFieldsTable(section);
        }

        private void fieldPropertyGrid_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            // Update item in the list (item is updated automatically as it 
            // has the reference to export field)
            fieldsDataGridView.Refresh();
        }

        /// <summary>
        /// Validates the changed symbols and updates the sections list
        /// </summary>
        private void sectionPropertyGrid_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            // Check against invalid values
            if (e.ChangedItem.Label.Equals("DecimalSymbol"))
            {
                // NOTE! It's possible to add multiple characters into the texbox
                // so only the first symbol is checked and it must not be
                // the same as grouping symbol
                string newValue = e.ChangedItem.Value.ToString().Trim();
                // The property grid hands in a string, which may hold several characters. Only the
                // first character is kept as the symbol. Empty input, blank input after Trim, and
                // "\0" are treated as no value, and the old value is put back.
                if (!string.IsNullOrEmpty(newValue) && !newValue.Equals("\0"))
                {                    
                    char value = newValue[0];
                    // Check that it is not grouping symbol
                    if (value.Equals(schema.GroupingSymbol))
                    {
                        // The property grid has already written the new value, so the old one is
                        // put back by direct assignment.
                        schema.DecimalSymbol = e.OldValue.ToString()[0];
                        MessageBox.Show("Decimal and grouping symbols cannot have same values.",
                            "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                } 
                else
                {
                    schema.DecimalSymbol = e.OldValue.ToString()[0];
                    MessageBox.Show("Decimal symbol cannot be empty.",
                        "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else if (e.ChangedItem.Label.Equals("GroupingSymbol"))
            {
                // NOTE! It's possible to add multiple characters into the texbox
                // so only the first symbol is checked and it must not be
                // the same as decimal symbol. A space is a valid grouping symbol, so the value
                // is not trimmed.
                string newValue = e.ChangedItem.Value.ToString();
                if (!string.IsNullOrEmpty(newValue) && !newValue.Equals("\0"))
                {
                    char value = newValue[0];
                    // Check that it is not decimal symbol
                    if (value.Equals(schema.DecimalSymbol))
                    {
                        schema.GroupingSymbol = e.OldValue.ToString()[0];
                        MessageBox.Show("Grouping and decimal symbols cannot have same values.",
                            "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    schema.GroupingSymbol = e.OldValue.ToString()[0];
                    MessageBox.Show("Grouping symbol cannot be empty.",
                        "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else if (e.ChangedItem.Label.Equals("Delimiter"))
            {
                // Delimiter must not be empty; a tab or a space is a valid delimiter, so the value
                // is not trimmed.
                string newValue = e.ChangedItem.Value.ToString();
                // Delimiter and quote character only need a value; they are not checked against
                // each other or against the number symbols.
                if (string.IsNullOrEmpty(newValue) || newValue.Equals("\0"))
                {
                    schema.Delimiter = e.OldValue.ToString()[0];
                    MessageBox.Show("Delimiter cannot be empty.",
                                    "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error);                    
                }
            }
            else if (e.ChangedItem.Label.Equals("QuoteCharacter"))
            {
                // Quote character must not be empty
                string newValue = e.ChangedItem.Value.ToString().Trim();
                if (string.IsNullOrEmpty(newValue) || newValue.Equals("\0"))
                {
                    schema.QuoteCharacter = e.OldValue.ToString()[0];
                    MessageBox.Show("Quote character cannot be empty.",
                                    "Invalid value", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            // Update the list
            sectionsDataGridView.Refresh();
            FillSectionsComboBox(schema);
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            // Only the OK button saves. Cancel leaves the schema file as it was last written,
            // while the edited objects stay in memory.
            schema.Save(this.schemaPath);
        }

        private void addFieldButton_Click(object sender, EventArgs e)
        {
            // We need selected section and item
            ExportSection selectedSection = sectionComboBox.SelectedItem as ExportSection;
            // Both a section in the combobox and a tree node are needed. Group nodes have no
            // DataSetField tag, so they are skipped.
            if (dataSetFieldsTreeView.SelectedNode != null && selectedSection != null)
            {
                DataSetField dataSetField = dataSetFieldsTreeView.SelectedNode.Tag as DataSetField;
                if (dataSetField != null)
                {
                    // Create field
                    ExportField field = ExportField.Default;
                    field.DataField = dataSetField;

                    // Add field to the section
                    selectedSection.Fields.Add(field);

                    // Update the list
                    FillFieldsTable(selectedSection);                    
                }
            }
        }

        private void moveFieldUpButton_Click(object sender, EventArgs e)
        {
            // Check if there are selections
            if (fieldsDataGridView.SelectedCells != null && 1 == fieldsDataGridView.SelectedCells.Count)
            {
                ExportSection section =
                    sectionComboBox.SelectedItem as ExportSection;

                if (section != null)
                {
                    // Get the index of selected item
                    int currentIndex = fieldsDataGridView.SelectedCells[0].RowIndex;
                    if (currentIndex > 0)
                    {
                        // Get the item values with the index
                        ExportField exportField =
                            section.Fields[currentIndex];

                        // Get also the previous one
                        ExportField upField =
                            section.Fields[currentIndex - 1];

                        // Swap the items (up)
                        section.Fields[currentIndex] = upField;
                        section.Fields[currentIndex - 1] = exportField;

                        // Update item values
                        FillFieldsTable(section);

                        // Select previous item
                        fieldsDataGridView.Rows[currentIndex - 1].Cells[0].Selected = true;
                    }
                }
            }
        }

        private void moveFieldDownButton_Click(object sender, EventArgs e)
        {
            // Check if there are selections
            if (fieldsDataGridView.SelectedCells != null && 1 == fieldsDataGridView.SelectedCells.Count)
            {
                ExportSection section =
                    sectionComboBox.SelectedItem as ExportSection;

                if (section != null)
                {
                    // Get the index of selected item
                    int currentIndex = fieldsDataGridView.SelectedCells[0].RowIndex;
                    if (currentIndex < section.Fields.Count - 1)
                    {
                        // Get the item values with the index
                        ExportField exportField =
                            section.Fields[currentIndex];

                        // Get also the next one
                        ExportField downField =
                            section.Fields[currentIndex + 1];

                        // Swap the items (down)
                        section.Fields[currentIndex] = downField;
                        section.Fields[currentIndex + 1] = exportField;

                        // Update item values
                        FillFieldsTable(section);

                        // Select next item
                        fieldsDataGridView.Rows[currentIndex + 1].Cells[0].Selected = true;
                    }
                }
            }
        }

        private void deleteFieldButton_Click(object sender, EventArgs e)
        {
            // Check if there are selections
            if (fieldsDataGridView.SelectedCells != null && 1 == fieldsDataGridView.SelectedCells.Count)
            {
                ExportSection section =
                    sectionComboBox.SelectedItem as ExportSection;

                if (section != null)
                {
                    // Get the selected item index
                    int currentIndex = fieldsDataGridView.SelectedCells[0].RowIndex;
                    if (currentIndex < section.Fields.Count)
                    {
                        // Remove the item at the index
                        section.Fields.RemoveAt(currentIndex);

                        // Update the list
                        FillFieldsTable(section);

                        // Select another item (if available)
                        if (fieldsTable.Rows.Count > 0)
                        {
                            // section.Fields.Count is already one smaller here. When the old last
                            // item was deleted, currentIndex equals Count and fails this check, so
                            // the else branch selects the new last row instead.
                            if (currentIndex == section.Fields.Count - 1 ||
                                currentIndex == 0)
                            {
                                // Select item at the same index
                                fieldsDataGridView.Rows[currentIndex].Cells[0].Selected = true;
                            }
                            else
                            {
                                // Select previous item
                                fieldsDataGridView.Rows[currentIndex - 1].Cells[0].Selected = true;
                            }
                        }
                        else
                        {
                            // Clear the property selection from the grid
                            fieldPropertyGrid.SelectedObject = null;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Moves the current section one index upwards
        /// </summary>
        private void moveSectionUpButton_Click(object sender, EventArgs e)
        {
            // Check if there are selections
            if (sectionsDataGridView.SelectedCells != null &&
                1 == sectionsDataGridView.SelectedCells.Count)
            {
                // currentIndex is an index into schema.Sections. Grid row 2 gives index 1, which
                // swaps with index 0. Index 0 means the first section and index -1 means the
                // schema row; neither can move up.
                int currentIndex =
                    // First item is the schema we need the index before it is moved.
                    sectionsDataGridView.SelectedCells[0].RowIndex - 1;      
                
                if (currentIndex > 0) 
                {
                    // Get the item values with the index
                    ExportSection exportSection =
                        schema.Sections[currentIndex];

                    // Get also the previous one
                    ExportSection upSection =
                        schema.Sections[currentIndex - 1];

                    // Swap the items (up)
                    schema.Sections[currentIndex] = upSection;
                    schema.Sections[currentIndex - 1] = exportSection;

                    // Update item values
                    FillSectionsTable(schema);

                    // Select current item
                    sectionsDataGridView.Rows[currentIndex].Cells[0].Selected = true;
                }
            }
        }

        /// <summary>
        /// Moves the current selection one index downwards
        /// </summary>
        private void moveSectionDownButton_Click(object sender, EventArgs e)
        {
            // Check if there are selections
            if (sectionsDataGridView.SelectedCells != null &&
                1 == sectionsDataGridView.SelectedCells.Count)
            {
                int currentIndex = 
                    // First item is the schema we need the index before it is moved.
                    sectionsDataGridView.SelectedCells[0].RowIndex - 1;

                // Index -1 is the schema row and the last section cannot move down. For example,
                // with 3 sections only indexes 0 and 1 pass this check.
                if (currentIndex >= 0 && currentIndex < schema.Sections.Count - 1)
                {
                    // Get the item values with the index
                    ExportSection exportSection =
                        schema.Sections[currentIndex];

                    // Get also the next one
                    ExportSection downSection =
                        schema.Sections[currentIndex + 1];

                    // Swap the items (down)
                    schema.Sections[currentIndex] = downSection;
                    schema.Sections[currentIndex + 1] = exportSection;

                    // Update item values
                    FillSectionsTable(schema);

                    // Select next item
                    sectionsDataGridView.Rows[currentIndex + 2].Cells[0].Selected = true;
                }
            }
        }

        private void deleteSectionButton_Click(object sender, EventArgs e)
        {
            // Check if there are selections
            if (sectionsDataGridView.SelectedCells != null &&
                1 == sectionsDataGridView.SelectedCells.Count)
            {
                int currentIndex = 
                    // First item is the schema, we need the index before it is moved.
                    sectionsDataGridView.SelectedCells[0].RowIndex - 1;
                
                // Index -1 is the schema row, which cannot be deleted.
                if (-1 < currentIndex && currentIndex < schema.Sections.Count)
                {
                    // Remove the item at the index
                    schema.Sections.RemoveAt(currentIndex);

                    // Update the list
                    FillSectionsTable(schema);
                    // The combobox holds the section objects themselves, so it must be rebuilt too
                    // or it would still offer the removed section.
                    FillSectionsComboBox(schema);

                    // Select another item (if available)
                    if (sectionsTable.Rows.Count > 0)
                    {
                        // Indexes here are section indexes after the removal; currentIndex + 1 is
                        // the grid row of the section that took the deleted one's place.
                        if (currentIndex == schema.Sections.Count - 1 ||
                            currentIndex == 0)
                        {
                            // Select item at the same index
                            sectionsDataGridView.Rows[currentIndex + 1].Cells[0].Selected = true;
                        }
                        else
                        {
                            // Select previous item
                            sectionsDataGridView.Rows[currentIndex].Cells[0].Selected = true;
                        }
                    }
                }
            }
        }

        private void newSection_Click(object sender, EventArgs e)
        {
            // Create new section to current schema
            ExportSection section = ExportSection.Default;

            // Make section unique and name it by default
            int count = schema.Sections.Count + 1;
            string sectionName;
            bool exists;
            do
            {
                exists = false;
                sectionName = "Section" + count;
                foreach (ExportSection exportSection in schema.Sections)
                {
                    if (exportSection.Name.Equals(sectionName))
                    {
                        exists = true;
                        count++;
                        break;
                    }
                }
            }
            while (exists);

            section.Name = sectionName;
            // The marker uses the same number as the name, so "Section5" gets "SEC5". Markers are
            // not checked for uniqueness here.
            section.Marker = "SEC" + count;

            // Add section to the section list
            schema.Sections.Add(section);

            // Update the list and combobox
            FillSectionsTable(schema);
            FillSectionsComboBox(schema);
            sectionsDataGridView.Refresh();
        }

        #endregion
    }
}
