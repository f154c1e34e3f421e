/*
 * Holds a data-export layout and stores it as XML. The layout has format settings (encoding,
 * number symbols, quote character, delimiter, export type and description), a dictionary of
 * dataset fields keyed by their DataField, and an ordered list of sections. Load fills these from
 * an Export root element whose attributes carry the settings. It then reads the DataSet fields and
 * then the Sections, handing the field dictionary to ExportSection.Create so sections can refer to
 * the fields read just before. Save writes the same layout back, delegating each field and section
 * to its own AddToXml, in the shape Load reads.
 */
namespace Brilerex.Utilities.DataExport {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data;
	using System.IO;
	using System.Text;
	using System.Xml;
	using System.Xml.XPath;
	
	using Brilerex.Common.Filtering;

	public class DataExportSchema : BaseDataExportDescriptor {
		/// <summary>
		/// Written by Save as the root Version attribute.
		/// </summary>
		private readonly string SCHEMAFILEVERSION = "1";
		private List<ExportSection> sections = new List<ExportSection>();
		private string dataSetName = "SchemaDataSet";
		/// <summary>
		/// Keyed by each field's DataField name when loaded; sections are resolved against this
		/// dictionary, so it must be filled before sections are built.
		/// </summary>
		private Dictionary<string, DataSetField> dataSetFields = new Dictionary<string, DataSetField>();
		/// <summary>
		/// Windows-1252 is also the fallback when FileEncoding or Load get an encoding name that
		/// GetEncoding rejects.
		/// </summary>
		private Encoding encoding = Encoding.GetEncoding("Windows-1252");
		private char decimalSymbol = '.';
		private char groupingSymbol = ',';
		private char quoteCharacter = '\"';
		private char delimiter = ';';
		private ExportType dataExportType = ExportType.Delimited;
		private string schemaDescription = string.Empty;
		
		public DataExportSchema() {
		}
		
		/// <summary>
		/// Hands out the live list, so callers add and remove sections on it directly; there is no
		/// setter.
		/// </summary>
		[Browsable(false)]
		public IList<ExportSection> Sections {
			get {
				return this.sections;
			}
		}
		
		[Browsable(false)]
		public string DataSetName {
			get {
				return this.dataSetName;
			}
			set {
				this.dataSetName = value;
			}
		}
		
		[Browsable(false)]
		public IDictionary<string, DataSetField> DataSetFields {
			get {
				return this.dataSetFields;
			}
			// Copies the pairs into a new dictionary with the default comparer, so later edits to
			// the passed dictionary do not reach the schema; a null value throws when enumerated.
			set {
				this.dataSetFields = new Dictionary<string, DataSetField>();
				foreach (KeyValuePair<string, DataSetField> pair in value) {
					this.dataSetFields.Add(pair.Key, pair.Value);
				}
			}
		}
		
		/// <summary>
		/// Accepts null; Save then writes Windows-1252 as the Encoding attribute.
		/// </summary>
		[Browsable(false)]
		public Encoding Encoding {
			get {
				return this.encoding;
			}
			set {
				this.encoding = value;
			}
		}
		
		/// <summary>
		/// Exposes the encoding by its WebName for editing; for example, setting "utf-8" selects
		/// UTF-8 and reads back as "utf-8".
		/// </summary>
		[TypeConverter(typeof(EncodingTypeConverter))]
		[LocalizedProperty("propFileEncoding", Description = "propFileEncodingDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public string FileEncoding {
			get {
				return this.encoding.WebName;
			}
			set {
				try {
					// GetEncoding throws ArgumentException for an unknown name and
					// ArgumentNullException, a subclass of it, for null, so both cases fall back
					// to Windows-1252.
					this.encoding = Encoding.GetEncoding(value);
				} catch (ArgumentException) {
					this.encoding = Encoding.GetEncoding("Windows-1252");
				}
			}
		}
		
		[LocalizedProperty("propDecimalSymbol", Description = "propDecimalSymbolDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public char DecimalSymbol {
			get {
				return this.decimalSymbol;
			}
			set {
				this.decimalSymbol = value;
			}
		}
		
		[LocalizedProperty("propGroupingSymbol", Description = "propGroupingSymbolDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public char GroupingSymbol {
			get {
				return this.groupingSymbol;
			}
			set {
				this.groupingSymbol = value;
			}
		}
		
		[LocalizedProperty("propQuoteCharacter", Description = "propQuoteCharacterDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public char QuoteCharacter {
			get {
				return this.quoteCharacter;
			}
			set {
				this.quoteCharacter = value;
			}
		}
		
		[LocalizedProperty("propDelimiter", Description = "propDelimiterDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public char Delimiter {
			get {
				return this.delimiter;
			}
			set {
				this.delimiter = value;
			}
		}
		
		[LocalizedProperty("propDataExportType", Description = "propDataExportTypeDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public ExportType DataExportType {
			get {
				return this.dataExportType;
			}
			set {
				this.dataExportType = value;
			}
		}
		
		[LocalizedProperty("propDescription", Description = "propDescriptionDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public string Description {
			get {
				return this.schemaDescription;
			}
			set {
				this.schemaDescription = value;
			}
		}
		
		/// <summary>
		/// Returns false when the file does not exist or is not well-formed XML; other failures
		/// while reading, such as an unknown ExportType name or an empty symbol attribute,
		/// propagate as exceptions.
		/// </summary>
		public bool Load(string fullSchemaPath) {
			bool load = false;
			
			if (File.Exists(fullSchemaPath)) {
				XmlDocument schema = new XmlDocument();
				// With no resolver, external DTDs or entities named in the file are not fetched.
				schema.XmlResolver = null;
				
				try {
					schema.Load(fullSchemaPath);
					
					// The Version attribute must match SCHEMAFILEVERSION; on a mismatch, or when
					// it is missing, nothing is read, yet Load still returns true.
					XmlAttribute version = schema.DocumentElement.Attributes["Version"];
					if (version != null && version.InnerText == SCHEMAFILEVERSION) {
						// The file replaces the fields and sections of an earlier Load or
						// assignment.
						this.dataSetFields.Clear();
						this.sections.Clear();
						
						XmlAttribute curAttr;
						
						curAttr = schema.DocumentElement.Attributes["Encoding"];
						if (curAttr != null) {
							string encodingString = curAttr.InnerText;
							try {
								this.encoding = Encoding.GetEncoding(encodingString);
							} catch (ArgumentException) {
								this.encoding = Encoding.GetEncoding("windows-1252");
							}
						}
						
						curAttr = schema.DocumentElement.Attributes["DecimalSymbol"];
						if (curAttr != null) {
							// Only the first character is kept, here and for the next three
							// attributes: "," gives ',' and ",." also gives ','; an empty
							// attribute throws IndexOutOfRangeException.
							this.decimalSymbol = curAttr.InnerText[0];
						}
						
						curAttr = schema.DocumentElement.Attributes["Delimiter"];
						if (curAttr != null) {
							this.delimiter = curAttr.InnerText[0];
						}
						
						curAttr = schema.DocumentElement.Attributes["QuoteCharacter"];
						if (curAttr != null) {
							this.quoteCharacter = curAttr.InnerText[0];
						}
						
						curAttr = schema.DocumentElement.Attributes["GroupingSymbol"];
						if (curAttr != null) {
							this.groupingSymbol = curAttr.InnerText[0];
						}
						
						curAttr = schema.DocumentElement.Attributes["ExportType"];
						if (curAttr != null) {
							// Enum.Parse is case-sensitive here and accepts a name such as
							// "FixedWidth" or a number such as "0" (also FixedWidth); any other
							// text throws ArgumentException, which Load does not catch.
							this.dataExportType = (ExportType) Enum.Parse(typeof(ExportType), curAttr.InnerText);
						}
						
						XPathNavigator navigator;
						
						navigator = schema.DocumentElement.CreateNavigator();
						// The empty namespace URI means the element must be in no namespace; Value
						// is the element's full text content.
						if (navigator.MoveToChild("Description", string.Empty)) {
							this.schemaDescription = navigator.Value;
						}
						
						// A fresh navigator from the root is needed because the previous one may
						// have moved into Description.
						navigator = schema.DocumentElement.CreateNavigator();
						if (navigator.MoveToChild("DataSet", string.Empty)) {
							// GetAttribute returns an empty string when Name is absent, so the
							// default name is then replaced by an empty one.
							this.dataSetName = navigator.GetAttribute("Name", string.Empty);
							
							// The first move enters DataSet's first child, the Fields element Save
							// writes, and the second enters that element's children; only children
							// named Field are read, and null results are skipped.
							if (navigator.MoveToFirstChild()) {
								if (navigator.MoveToFirstChild()) {
									do {
										if (navigator.Name.Equals("Field")) {
											DataSetField dataField = DataSetField.Create(navigator);
											if (dataField != null) {
												// Dictionary.Add throws on a duplicate DataField
												// key within the file.
												this.dataSetFields.Add(dataField.DataField, dataField);
											}
										}
									} while (navigator.MoveToNext());
								}
							}
						}
						
						navigator = schema.DocumentElement.CreateNavigator();
						// Sections are appended to the list that was cleared above.
						if (navigator.MoveToChild("Sections", string.Empty) && navigator.MoveToFirstChild()) {
							do {
								if (navigator.Name.Equals("Section")) {
									// ExportSection.Create receives the dictionary filled above,
									// which is why fields must be read before sections.
									ExportSection section = ExportSection.Create(navigator, this.dataSetFields);
									if (section != null) {
										this.sections.Add(section);
									}
								}
							} while (navigator.MoveToNext());
						}
					}
					
					load = true;
				} catch (XmlException) {
				}
				
			}
			
			return load;
		}
		
		/// <summary>
		/// Creates or overwrites the file and returns true whenever it finishes; IO or writer
		/// failures surface as exceptions, never as false.
		/// </summary>
		public bool Save(string fullSchemaPath) {
			XmlTextWriter xmlWriter = new XmlTextWriter(fullSchemaPath, Encoding.UTF8);
			
			xmlWriter.Formatting = Formatting.Indented;
			xmlWriter.IndentChar = '\t';
			xmlWriter.Indentation = 1;
			
			// The declaration names utf-8 to match the UTF8 encoding given to the writer.
			xmlWriter.WriteProcessingInstruction("xml", "version='1.0' encoding='utf-8'");
			
			xmlWriter.WriteStartElement("Export");
			xmlWriter.WriteAttributeString("Version", SCHEMAFILEVERSION);
			
			// A char's string form is always one character, so Delimiter and QuoteCharacter are
			// always written.
			if (!string.IsNullOrEmpty(this.delimiter.ToString())) {
				xmlWriter.WriteAttributeString("Delimiter", this.delimiter.ToString());
			}
			
			if (!string.IsNullOrEmpty(this.quoteCharacter.ToString())) {
				xmlWriter.WriteAttributeString("QuoteCharacter", this.quoteCharacter.ToString());
			}
			
			xmlWriter.WriteAttributeString("DecimalSymbol", this.decimalSymbol.ToString());
			xmlWriter.WriteAttributeString("GroupingSymbol", this.groupingSymbol.ToString());
			xmlWriter.WriteAttributeString("ExportType", this.dataExportType.ToString());
			
			if (this.encoding != null) {
				// WebName is the value Load later passes back to Encoding.GetEncoding.
				xmlWriter.WriteAttributeString("Encoding", this.encoding.WebName);
			} else {
				xmlWriter.WriteAttributeString("Encoding", "Windows-1252");
			}
			
			xmlWriter.WriteElementString("Description", this.schemaDescription);
			
			xmlWriter.WriteStartElement("DataSet");
			xmlWriter.WriteAttributeString("Name", this.dataSetName);
			
			// Fields is written as DataSet's first child, the position Load navigates to.
			xmlWriter.WriteStartElement("Fields");
			// Field order in the file follows the dictionary's enumeration order.
			foreach (KeyValuePair<string, DataSetField> pair in this.dataSetFields) {
				pair.Value.AddToXml(xmlWriter);
			}
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			
			xmlWriter.WriteStartElement("Sections");
			// Sections are written in list order, and Load appends them back in that order.
			foreach (ExportSection exportSection in this.sections) {
				exportSection.AddToXml(xmlWriter);
			}	
			xmlWriter.WriteEndElement();
			
			xmlWriter.WriteEndElement();
			xmlWriter.Close();
			
			return true;
		}
	}
}
