/*
 * Holds a section header's text and style, read from a Header element by Create and written back
 * in the same Text-then-Style layout by AddToXml. ExpandableObjectConverter lets a property grid
 * show Value and Style as nested entries.
 */
namespace Brilerex.Utilities.DataExport {
	using System;
	using System.ComponentModel;
	using System.Xml;
	using System.Xml.XPath;
	
	using Brilerex.Common.Filtering;
	
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class ExportSectionHeader : BaseDataExportDescriptor {
		private ExportStyle style = ExportStyle.Default;
		private string headerValue = string.Empty;
		
		public static ExportSectionHeader Create(IXPathNavigable headerElement) {
			if (headerElement == null) {
				throw new ArgumentNullException("headerElement");
			}
			
			ExportSectionHeader retVal = null;
			
			XPathNavigator headerNavigator = headerElement.CreateNavigator();
			// Returns null when the element is not named Header; other child names are ignored,
			// and a repeated Text or Style overwrites the earlier one.
			if (headerNavigator.Name == "Header") {
				retVal = new ExportSectionHeader();
				
				if (headerNavigator.MoveToFirstChild()) {
					do {
						switch (headerNavigator.Name) {
							case "Text":
								retVal.headerValue = headerNavigator.Value;
								break;
							case "Style":
								retVal.style = ExportStyle.Create(headerNavigator);
								break;
						}
					} while (headerNavigator.MoveToNext());
				}
			}
			
			return retVal;
		}
		
		/// <summary>
		/// Each read returns a new header with empty text and ExportStyle.Default.
		/// </summary>
		public static ExportSectionHeader Default {
			get {
				return new ExportSectionHeader();
			}
		}
		
		private ExportSectionHeader() {
		}
		
		[LocalizedProperty("propHeaderValue", Description = "propHeaderValueDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public string Value {
			get {
				return this.headerValue;
			}
			set {
				this.headerValue = value;
			}
		}
		
		[LocalizedProperty("propStyle", Description = "propHeaderStyleDescription", StringTableName = "Brilerex.Utilities.DataExport.StringTable")]
		public ExportStyle Style {
			get {
				return this.style;
			}
		}
		
		public void AddToXml(XmlWriter writer) {
			if (writer != null) {
				writer.WriteStartElement("Header");
				
				writer.WriteStartElement("Text");
				// Text is written even when empty, so Create always finds a Text child to read.
				writer.WriteValue(this.Value);
				writer.WriteEndElement();
				
				this.Style.AddToXml(writer);
				
				writer.WriteEndElement();
			}
		}
		
		public override string ToString() {
			return this.headerValue;
		}
	}
}
