/*
 * Describes one section of an export: a name, a marker, a header and an ordered list of export
 * fields. Create builds it from a Section element, reading its Header and the SectionField entries
 * under SectionFields, each resolved against the schema's dataset field dictionary. AddToXml
 * writes the same element layout back. GroupingFields is recomputed from the fields on every read.
 */
namespace Brilerex.Utilities.DataExport {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Xml;
	
	using Brilerex.Common.Filtering;

	public class ExportSection : BaseDataExportDescriptor {
		private string name = string.Empty;
		private string marker = string.Empty;
		private ExportSectionHeader header = ExportSectionHeader.Default;
		private List<ExportField> fields = new List<ExportField>();
		
		/// <summary>
		/// Returns null when the element is not named Section; CreateNavigator gives a separate
		/// navigator, so moving it here does not shift the caller's loop position.
		/// </summary>
		public static ExportSection Create(System.Xml.XPath.IXPathNavigable sectionElement, Dictionary<string, DataSetField> dataFields) {
			if (sectionElement == null) {
				throw new ArgumentNullException("rowElement");
			}
			
			ExportSection retVal = null;
			
			System.Xml.XPath.XPathNavigator sectionNavigator = sectionElement.CreateNavigator();
			if (sectionNavigator.Name == "Section") {
				retVal = new ExportSection();
				
				// Missing Name or Marker attributes become empty strings.
				retVal.name = sectionNavigator.GetAttribute("Name", "");
				retVal.marker = sectionNavigator.GetAttribute("Marker", "");
				
				// Without a Header child the section keeps the empty default header.
				if (sectionNavigator.MoveToChild("Header", "")) {
					retVal.header = ExportSectionHeader.Create(sectionNavigator);
					// Returns to the Section element after reading Header so SectionFields can be
					// found; when no Header exists the navigator is still there.
					sectionNavigator.MoveToParent();
				}
				
				if (sectionNavigator.MoveToChild("SectionFields", "")) {
					if (sectionNavigator.MoveToFirstChild()) {
						do {
							// Only SectionField children count; others are ignored, and null
							// results from ExportField.Create are skipped.
							switch (sectionNavigator.Name) {
								case "SectionField":
									ExportField field = ExportField.Create(sectionNavigator, dataFields);
									if (field != null) {
										retVal.Fields.Add(field);
									}
									break;
							}
						} while (sectionNavigator.MoveToNext());
					}
				}
			}
			
			return retVal;
		}
		
		/// <summary>
		/// Returns a new empty section on each read, not a shared instance.
		/// </summary>
		public static ExportSection Default {
			get {
				return new ExportSection();
			}
		}
		
		private ExportSection() {
		}
		
		[LocalizedProperty("propSectionName", Description = "propSectionNameDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public string Name {
			get {
				return this.name;
			}
			set {
				this.name = value;
			}
		}
		
		[LocalizedProperty("propMarker", Description = "propMarkerDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public string Marker {
			get {
				return this.marker;
			}
			set {
				this.marker = value;
			}
		}
		
		[LocalizedProperty("propHeader", Description = "propHeaderDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public ExportSectionHeader Header {
			get {
				return this.header;
			}
		}
		
		[Browsable(false)]
		public IList<ExportField> Fields {
			get {
				return this.fields;
			}
			set {
				// Copies the given items into a new list, keeping the caller's collection
				// separate; a null value throws from AddRange.
				this.fields = new List<ExportField>();
				this.fields.AddRange(value);
			}
		}
		
		[Browsable(false)]
		public IList<DataSetField> GroupingFields {
			get {
				// Built fresh on each read, in field order, from the DataField of each field whose
				// Grouping is set; edits to it do not change the section.
				List<DataSetField> retVal = new List<DataSetField>();
				foreach (ExportField field in this.Fields) {
					if (field.Grouping) {
						retVal.Add(field.DataField);
					}
				}
				return retVal;
			}
		}
		
		public void AddToXml(XmlWriter writer) {
			// A null writer writes nothing and raises no error.
			if (writer != null) {
				writer.WriteStartElement("Section");
				writer.WriteAttributeString("Name", this.Name);
				writer.WriteAttributeString("Marker", this.Marker);
				
				this.header.AddToXml(writer);
				
				writer.WriteStartElement("SectionFields");
				foreach (ExportField exportField in fields) {
					exportField.AddToXml(writer);
				}
				writer.WriteEndElement();
				
				writer.WriteEndElement();
			}
		}
		
		public override string ToString() {
			return this.name;
		}
	}
}
