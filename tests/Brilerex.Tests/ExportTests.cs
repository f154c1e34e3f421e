/*
 * Exercises the Brilerex data-export library end to end. A DataExportSchema is built in code or
 * from hand-written XML, saved and reloaded, and passed to DataExporterFactory; the exporter's
 * text output is then read back line by line. Two tests drive ExportSchemaEditor through its
 * private controls. The helpers build on one another: Field builds one ExportField, Schema wraps
 * two of them in a single section, Table supplies three readings, and Export runs the exporter
 * with section headers, column headers and line markers all on. Every output file gets a fresh
 * name in the temp folder, so no two tests write the same file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Brilerex.Utilities.DataExport;
using Xunit;

namespace Brilerex.Tests
{
    public class ExportTests
    {
        static string TempFile(string extension)
        {
            // The GUID's "N" format gives 32 hex digits with no dashes, so each call yields a new
            // name.
            return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + extension);
        }

        static ExportField Field(DataSetField dataField, int width, TextAlign alignment, bool quoted)
        {
            // Starts from ExportField.Default, so any style setting not passed here keeps its
            // default value.
            ExportField field = ExportField.Default;
            field.DataField = dataField;
            field.Style.Width = width;
            field.Style.Alignment = alignment;
            field.Style.Quoted = quoted;
            return field;
        }

        /// <summary>A schema over Station (string) and Temp (double) with one section "Stations", marker "ST".</summary>
        static DataExportSchema Schema(ExportType type, params ExportField[] fields)
        {
            DataExportSchema schema = new DataExportSchema();
            schema.DataExportType = type;
            // Only fields[0] and fields[1] are read, so callers must pass at least two fields,
            // with Station first and Temp second.
            schema.DataSetFields = new Dictionary<string, DataSetField>
            {
                { "Station", fields[0].DataField },
                { "Temp", fields[1].DataField }
            };
            ExportSection section = ExportSection.Default;
            section.Name = "Stations";
            section.Marker = "ST";
            section.Header.Value = "Station temperatures";
            section.Fields = fields;
            schema.Sections.Add(section);
            return schema;
        }

        static DataTable Table()
        {
            DataTable table = new DataTable("Readings");
            table.Columns.Add("Station", typeof(string));
            table.Columns.Add("Temp", typeof(double));
            // Two rows share the key "Northern", which gives the grouping test a duplicate to
            // drop. The value 20.14 has more decimals than the "0.0" format keeps.
            table.Rows.Add("Northern", 20.14);
            table.Rows.Add("Northern", 21.0);
            table.Rows.Add("South", 24.9);
            return table;
        }

        static string[] Export(DataExportSchema schema)
        {
            IDataExporter exporter = DataExporterFactory.CreateExporter(schema.DataExportType, schema);
            exporter.IncludeColumnHeaders = true;
            exporter.IncludeSectionHeaders = true;
            exporter.IncludeLineMarker = true;
            exporter.SetDataSource(Table());
            string path = TempFile(".txt");
            Assert.True(exporter.Export(path));
            return File.ReadAllLines(path);
        }

        static DataSetField Station()
        {
            return new DataSetField("Station", "Station", TypeCode.String, string.Empty);
        }

        static DataSetField Temp()
        {
            return new DataSetField("Temp", "Temp", TypeCode.Double, "Values");
        }

        /// <summary>
        /// Reads a private instance field by name; a misspelt name makes GetField return null, and
        /// the call then fails with NullReferenceException.
        /// </summary>
        static T Member<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        /// <summary>A property the grid reports as changed.</summary>
        class ChangedItem : GridItem
        {
            /// <summary>
            /// Only Label and Value carry data, and every other member returns null or false. That
            /// is enough for a PropertyValueChangedEventArgs to carry a changed label and its new
            /// value.
            /// </summary>
            readonly string label;
            readonly object value;

            public ChangedItem(string label, object value)
            {
                this.label = label;
                this.value = value;
            }

            public override GridItemCollection GridItems { get { return null; } }
            public override GridItemType GridItemType { get { return GridItemType.Property; } }
            public override string Label { get { return label; } }
            public override GridItem Parent { get { return null; } }
            public override PropertyDescriptor PropertyDescriptor { get { return null; } }
            public override object Value { get { return value; } }
            public override bool Select() { return false; }
        }

        [Fact]
        public void SaveThenLoadKeepsFieldsSectionsAndStyles()
        {
            // Each style member is set to its own value, so the reloaded schema can be checked
            // member by member.
            ExportField temp = Field(Temp(), 9, TextAlign.Center, true);
            temp.Style.FormatString = "0.00";
            temp.Style.ForeColor = Color.FromArgb(255, 18, 52, 86);
            temp.Grouping = true;
            DataExportSchema schema = Schema(ExportType.FixedWidth, Field(Station(), 12, TextAlign.Left, false), temp);
            schema.Delimiter = '|';
            schema.DecimalSymbol = ',';
            schema.GroupingSymbol = ' ';
            schema.Description = "Readings of the day";
            string path = TempFile(".xml");
            schema.Save(path);

            DataExportSchema loaded = new DataExportSchema();
            Assert.True(loaded.Load(path));
            Assert.Equal(ExportType.FixedWidth, loaded.DataExportType);
            // Joins the three symbols and the description into one string: '|', then ',', then the
            // grouping space, then the separating space. That is why two spaces come before the
            // description.
            Assert.Equal("|,  Readings of the day", "" + loaded.Delimiter + loaded.DecimalSymbol + loaded.GroupingSymbol + " " + loaded.Description);
            Assert.Equal(TypeCode.Double, loaded.DataSetFields["Temp"].FieldTypeCode);
            Assert.Equal("Values", loaded.DataSetFields["Temp"].DisplayGroup);
            ExportSection section = Assert.Single(loaded.Sections);
            Assert.Equal("Stations/ST/Station temperatures", section.Name + "/" + section.Marker + "/" + section.Header.Value);
            Assert.Equal(new[] { "Station", "Temp" }, new[] { section.Fields[0].ValueFieldId, section.Fields[1].ValueFieldId });
            ExportStyle style = section.Fields[1].Style;
            Assert.Equal("9 Center True 0.00", style.Width + " " + style.Alignment + " " + style.Quoted + " " + style.FormatString);
            Assert.True(section.Fields[1].Grouping);
            Assert.Equal(TextAlign.Left, section.Fields[0].Style.Alignment);
            // Compared through ToArgb because Color equality also checks whether a colour is
            // named, and a colour rebuilt from saved data need not match on that.
            Assert.Equal(Color.FromArgb(255, 18, 52, 86).ToArgb(), style.ForeColor.ToArgb());
            Assert.Equal(Color.White, style.BackColor);
        }

        [Fact]
        public void SectionWithoutHeaderKeepsItsFields()
        {
            string path = TempFile(".xml");
            // The Section element has no Header child, yet Load must still read its single
            // SectionField.
            File.WriteAllText(path, "<Export Version=\"1\"><DataSet Name=\"Readings\"><Fields>"
                + "<Field Name=\"Station\"><DataField>Station</DataField><TypeName>String</TypeName></Field>"
                + "</Fields></DataSet><Sections><Section Name=\"Plain\" Marker=\"P\"><SectionFields>"
                + "<SectionField><Value>Station</Value></SectionField>"
                + "</SectionFields></Section></Sections></Export>");
            DataExportSchema schema = new DataExportSchema();
            Assert.True(schema.Load(path));
            ExportSection section = Assert.Single(schema.Sections);
            Assert.Equal("Station", Assert.Single(section.Fields).ValueFieldId);
        }

        [Fact]
        public void DelimitedExportWritesSectionHeaderColumnHeadersMarkersAndQuotes()
        {
            ExportField temp = Field(Temp(), 15, TextAlign.Right, false);
            temp.Style.FormatString = "0.0";
            DataExportSchema schema = Schema(ExportType.Delimited, Field(Station(), 15, TextAlign.Right, true), temp);
            schema.DecimalSymbol = ',';

            // The column-header line is indented by two spaces, the width of the marker "ST", so
            // the names line up over the marked rows. Width and alignment add no padding in
            // delimited output, and the quoted Station gets double quotes. With format "0.0" and
            // ',' as decimal symbol, 20.14 becomes "20,1"; the ';' delimiter was never set here.
            Assert.Equal(new[]
            {
                "Station temperatures",
                "  Station;Temp",
                "ST\"Northern\";20,1",
                "ST\"Northern\";21,0",
                "ST\"South\";24,9"
            }, Export(schema));
        }

        [Fact]
        public void FixedWidthExportAlignsCutsAndPads()
        {
            DataExportSchema schema = Schema(ExportType.FixedWidth, Field(Station(), 6, TextAlign.Left, false), Field(Temp(), 7, TextAlign.Right, true));
            string[] lines = Export(schema);
            // Station has width 6 and left alignment, so "Station" is cut to "Statio" and
            // "Northern" to "Northe", while "South" is padded to "South ". Temp has width 7 and
            // right alignment, giving "   Temp" in the header.
            Assert.Equal("  Statio   Temp", lines[1]);
            // The quotes count toward the width: they take 2 of Temp's 7 columns and leave 5 for
            // the value, so 24.9 becomes " 24.9" inside the quotes. No delimiter is written
            // between fixed-width columns.
            Assert.Equal("STNorthe\"20.14\"", lines[2]);
            Assert.Equal("STSouth \" 24.9\"", lines[4]);

            schema.Sections[0].Fields[0].Style.Alignment = TextAlign.Center;
            schema.Sections[0].Fields[0].Style.Width = 10;
            // Centring "South" in width 10 leaves 5 spare columns, which go 3 to the left and 2 to
            // the right.
            Assert.Equal("ST   South  \" 24.9\"", Export(schema)[4]);
        }

        [Fact]
        public void GroupingKeepsTheFirstRowOfEachKey()
        {
            ExportField station = Field(Station(), 15, TextAlign.Left, false);
            station.Grouping = true;
            DataExportSchema schema = Schema(ExportType.Delimited, station, Field(Temp(), 15, TextAlign.Left, false));
            string[] lines = Export(schema);
            // Only the first row of each Station is kept: Northern keeps 20.14 and its 21.0 row is
            // dropped. The four lines are two header lines plus two data rows. Temp has no format
            // string, so 20.14 is written as it is, with '.'.
            Assert.Equal(new[] { "STNorthern;20.14", "STSouth;24.9" }, new[] { lines[2], lines[3] });
            Assert.Equal(4, lines.Length);
        }

        [Fact]
        public void SchemaAndExporterErrorPaths()
        {
            DataExportSchema schema = new DataExportSchema();
            schema.FileEncoding = "no-such-encoding";
            // An unknown encoding name is not kept; the property falls back to Windows-1252,
            // compared here ignoring case.
            Assert.Equal("Windows-1252", schema.FileEncoding, ignoreCase: true);

            string path = TempFile(".xml");
            // A file with Version 2 still loads with true, yet neither its Delimiter nor its
            // DataSet name is taken, so the defaults ';' and "SchemaDataSet" remain.
            File.WriteAllText(path, "<Export Version=\"2\" Delimiter=\"|\"><DataSet Name=\"Other\" /></Export>");
            Assert.True(schema.Load(path));
            Assert.Equal(';', schema.Delimiter);
            Assert.Equal("SchemaDataSet", schema.DataSetName);

            // A null schema still yields an exporter, but it reports export as not allowed and
            // throws InvalidOperationException on Export. An empty path throws the same exception
            // even with a schema, and ExportType value 7 makes the factory return null.
            IDataExporter exporter = DataExporterFactory.CreateExporter(ExportType.Delimited, null);
            Assert.False(exporter.IsExportAllowed);
            Assert.Throws<InvalidOperationException>(() => exporter.Export(TempFile(".txt")));
            Assert.Throws<InvalidOperationException>(() => DataExporterFactory.CreateExporter(ExportType.Delimited, schema).Export(""));
            Assert.Null(DataExporterFactory.CreateExporter((ExportType)7, schema));
        }

        [Fact]
        public void LocalizedDisplayNamesAndDescriptionsReachTheGridDescriptors()
        {
            DataExportSchema schema = new DataExportSchema();
            // Filtering on BrowsableAttribute.Yes leaves UserData out of the schema's descriptors.
            // The section's UserData is still listed, with its own name as display name and an
            // empty description.
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(schema, new Attribute[] { BrowsableAttribute.Yes });
            Assert.Equal("DecimalSymbol", properties["DecimalSymbol"].DisplayName);
            Assert.Equal("The character that separates the decimals of a number.", properties["DecimalSymbol"].Description);
            Assert.Null(properties["UserData"]);

            ExportSection section = ExportSection.Default;
            PropertyDescriptor header = TypeDescriptor.GetProperties(section)["Header"];
            Assert.Equal("The header line written before the section.", header.Description);
            PropertyDescriptor userData = TypeDescriptor.GetProperties(section)["UserData"];
            Assert.Equal("UserData", userData.DisplayName);
            Assert.Equal("", userData.Description);

            PropertyGrid grid = new PropertyGrid();
            grid.SelectedObject = schema;
            Assert.Equal("Delimiter", TypeDescriptor.GetProperties(grid.SelectedObject)["Delimiter"].DisplayName);
        }

        [Fact]
        public void EditorOkWritesTheSchemaWithTheAddedSection()
        {
            string path = TempFile(".xml");
            using (ExportSchemaEditor editor = new ExportSchemaEditor(path, Table()))
            {
                // Show creates the controls that the clicks below need. The schema file must not
                // exist until OK is pressed.
                editor.Show();
                Assert.False(File.Exists(path));
                Button newSection = (Button)typeof(ExportSchemaEditor).GetField("newSectionButton", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(editor);
                newSection.PerformClick();
                editor.AcceptButton.PerformClick();
                editor.Close();
            }
            DataExportSchema loaded = new DataExportSchema();
            Assert.True(loaded.Load(path));
            // The data-set name comes from the DataTable's name "Readings", and Temp's type code
            // from its double column. The new section gets the name "Section1" and the marker
            // "SEC1".
            Assert.Equal("Readings", loaded.DataSetName);
            Assert.Equal(TypeCode.Double, loaded.DataSetFields["Temp"].FieldTypeCode);
            Assert.Equal("Section1 SEC1", loaded.Sections[0].Name + " " + loaded.Sections[0].Marker);
        }

        [Fact]
        public void EditorTakesAWhitespaceDelimiterAndKeepsTheChosenSectionAfterAnEdit()
        {
            string path = TempFile(".xml");
            List<string> messages = new List<string>();
            using (ExportSchemaEditor editor = new ExportSchemaEditor(path, Table()))
            using (Timer answer = new Timer { Interval = 100 })
            {
                // The WinForms Timer ticks on the UI thread, even inside a message box's own
                // message loop. This lets it close any message box the editor opens and record its
                // title; the empty list asserted afterwards shows that none appeared.
                answer.Tick += (sender, e) =>
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                    {
                        messages.Add(box.Text);
                        box.Close();
                    }
                };
                answer.Start();
                editor.Show();
                Member<Button>(editor, "newSectionButton").PerformClick();
                // Selects the new section and the Station node, so that the later Add Field click
                // has both a section and a field chosen.
                Member<ComboBox>(editor, "sectionComboBox").SelectedIndex = 0;
                TreeView tree = Member<TreeView>(editor, "dataSetFieldsTreeView");
                tree.SelectedNode = tree.Nodes.Find("Station", true)[0];
                MethodInfo changed = typeof(ExportSchemaEditor).GetMethod("sectionPropertyGrid_PropertyValueChanged", BindingFlags.NonPublic | BindingFlags.Instance);

                // Changing the schema in code does not raise the grid's PropertyValueChanged
                // event. Each change is therefore followed by a direct call to the handler with
                // the label, the new value and the old value.
                Member<DataExportSchema>(editor, "schema").Sections[0].Name = "Stations";
                changed.Invoke(editor, new object[] { null, new PropertyValueChangedEventArgs(new ChangedItem("Name", "Stations"), "Section1") });
                // A tab is a whitespace delimiter; the editor must take it without a message box
                // and save it.
                Member<DataExportSchema>(editor, "schema").Delimiter = '\t';
                changed.Invoke(editor, new object[] { null, new PropertyValueChangedEventArgs(new ChangedItem("Delimiter", '\t'), ';') });
                TabPage fieldsPage = Member<TabPage>(editor, "fieldsTabPage");
                ((TabControl)fieldsPage.Parent).SelectedTab = fieldsPage;
                // Adding the field after the Name and Delimiter edits checks that the section
                // chosen earlier is still current. The saved file has Station as the only field of
                // the renamed section.
                Member<Button>(editor, "addFieldButton").PerformClick();
                editor.AcceptButton.PerformClick();
                editor.Close();
            }
            Assert.Empty(messages);
            DataExportSchema loaded = new DataExportSchema();
            Assert.True(loaded.Load(path));
            Assert.Equal('\t', loaded.Delimiter);
            Assert.Equal("Stations", loaded.Sections[0].Name);
            Assert.Equal("Station", Assert.Single(loaded.Sections[0].Fields).ValueFieldId);
        }
    }
}
