/*
 * Binds one section column to a DataSetField, adding a grouping flag and a style. Create builds an
 * instance from a SectionField element by looking up the Value text in the dataset-field
 * dictionary, and AddToXml writes the same child layout back so Load and Save round-trip.
 * ColumnHeader and ValueFieldId have no storage of their own: they read and write the referenced
 * DataSetField.
 */
namespace Brilerex.Utilities.DataExport {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Xml;
	using System.Xml.XPath;
	
	using Brilerex.Common.Filtering;
	
	public class ExportField : BaseDataExportDescriptor {
		/// <summary>
		/// Null on an instance from Default until DataField is assigned; ColumnHeader,
		/// ValueFieldId, AddToXml and ToString all dereference it.
		/// </summary>
		private DataSetField dataField;
		private bool grouping;
		private ExportStyle style = ExportStyle.Default;
		
		/// <summary>
		/// Throws ArgumentNullException for a null element and InvalidOperationException when no
		/// known data field is set; it never returns null.
		/// </summary>
		public static ExportField Create(IXPathNavigable fieldElement, Dictionary<string, DataSetField> dataFields) {
			if (fieldElement == null) {
				throw new ArgumentNullException("fieldElement");
			}
			
			ExportField retVal = null;
			
			XPathNavigator fieldNavigator = fieldElement.CreateNavigator();
			if (fieldNavigator.Name == "SectionField") {
				retVal = new ExportField();
				
				if (fieldNavigator.MoveToFirstChild()) {
					do {
						// Unknown child names are skipped, and a repeated Value, Grouping or Style
						// child overwrites the earlier one.
						switch (fieldNavigator.Name) {
							case "Value":
								string dataField = fieldNavigator.Value;
								// A name missing from dataFields leaves the field unset, so Create
								// throws InvalidOperationException below.
								DataSetField curDataField;
								dataFields.TryGetValue(dataField, out curDataField);
								if (curDataField == null) {
									// Inside a do-while, continue jumps to the MoveToNext
									// condition, so the next sibling is still read.
									continue;
								}
								
								retVal.DataField = curDataField;
								break;
							case "Grouping":
								// An unparsable value leaves grouping false, because TryParse
								// writes false on failure.
								bool.TryParse(fieldNavigator.Value, out retVal.grouping);
								break;
							case "Style":
								retVal.style = ExportStyle.Create(fieldNavigator);
								break;
						}
					} while (fieldNavigator.MoveToNext());
				}
			}
			
			// A navigator not on a SectionField element leaves retVal null, and this dereference
			// then throws NullReferenceException.
			if (retVal.DataField != null) {
				return retVal;
			}
			
			throw new InvalidOperationException("Unknown data field.");
		}
		
		/// <summary>
		/// Each read returns a new instance with no data field, grouping false and
		/// ExportStyle.Default.
		/// </summary>
		public static ExportField Default {
			get {
				return new ExportField();
			}
		}
		
		private ExportField() {
		}
		
		[LocalizedProperty("propColumnHeader", Description = "propColumnHeaderDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public string ColumnHeader {
			get {
				// Renaming the header changes the data field's Name, not a value kept on this
				// column.
				return this.dataField.Name;
			}
			set {
				this.dataField.Name = value;
			}
		}
		
		[LocalizedProperty("propGrouping", Description = "propGroupingDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public bool Grouping {
			get {
				return this.grouping;
			}
			set {
				this.grouping = value;
			}
		}
		
		[Browsable(false)]
		public DataSetField DataField {
			get {
				return this.dataField;
			}
			set {
				this.dataField = value;
			}
		}

		[LocalizedProperty("propValueFieldID", Description = "propValueFieldIDDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		[TypeConverter(typeof(ValueFieldTypeConverter))]
		public string ValueFieldId {
			get {
				// Changing the id edits DataSetField.DataField but does not re-key
				// DataExportSchema's dictionary until Save and a later Load.
				return this.dataField.DataField;
			}
			set {
				this.dataField.DataField = value;
			}
		}
		
		[LocalizedProperty("propStyle", Description = "propFieldStyleDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public ExportStyle Style {
			get {
				return this.style;
			}
			set {
				this.style = value;
			}
		}
		
		public void AddToXml(XmlWriter writer) {
			if (writer != null) {
				writer.WriteStartElement("SectionField");
				
				// Value stores the data field's key, which Create resolves on load; Grouping is
				// written as "True" or "False", which bool.TryParse reads back.
				writer.WriteElementString("Value", this.dataField.DataField);
				writer.WriteElementString("Grouping", this.Grouping.ToString());
				this.style.AddToXml(writer);
				
				writer.WriteEndElement();
			}
		}
		
		public override string ToString() {
			return this.ColumnHeader;
		}
	}
}
