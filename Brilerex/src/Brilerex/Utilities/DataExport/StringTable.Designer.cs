namespace Brilerex.Utilities.DataExport {
	[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
	internal class StringTable {
		
		private static global::System.Resources.ResourceManager resourceMan;
		
		private static global::System.Globalization.CultureInfo resourceCulture;
		
		internal StringTable() {
		}
		
		/// <summary>
		///   Returns the cached ResourceManager instance used by this class.
		/// </summary>
		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
		internal static global::System.Resources.ResourceManager ResourceManager {
			get {
				if (object.ReferenceEquals(resourceMan, null)) {
					global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Brilerex.Utilities.DataExport.StringTable", typeof(StringTable).Assembly);
					resourceMan = temp;
				}
				return resourceMan;
			}
		}
		
		/// <summary>
		///   Overrides the CurrentUICulture property for all
		///   resource lookups using this strongly typed resource class.
		/// </summary>
		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
		internal static global::System.Globalization.CultureInfo Culture {
			get {
				return resourceCulture;
			}
			set {
				resourceCulture = value;
			}
		}
		
		internal static string propAlignment {
			get {
				return ResourceManager.GetString("propAlignment", resourceCulture);
			}
		}
		
		internal static string propAlignmentDescription {
			get {
				return ResourceManager.GetString("propAlignmentDescription", resourceCulture);
			}
		}
		
		internal static string propBackColor {
			get {
				return ResourceManager.GetString("propBackColor", resourceCulture);
			}
		}
		
		internal static string propBackColorDescription {
			get {
				return ResourceManager.GetString("propBackColorDescription", resourceCulture);
			}
		}
		
		internal static string propColumnHeader {
			get {
				return ResourceManager.GetString("propColumnHeader", resourceCulture);
			}
		}
		
		internal static string propColumnHeaderDescription {
			get {
				return ResourceManager.GetString("propColumnHeaderDescription", resourceCulture);
			}
		}
		
		internal static string propDataExportType {
			get {
				return ResourceManager.GetString("propDataExportType", resourceCulture);
			}
		}
		
		internal static string propDataExportTypeDescription {
			get {
				return ResourceManager.GetString("propDataExportTypeDescription", resourceCulture);
			}
		}
		
		internal static string propDataSetName {
			get {
				return ResourceManager.GetString("propDataSetName", resourceCulture);
			}
		}
		
		internal static string propDataSetNameDescription {
			get {
				return ResourceManager.GetString("propDataSetNameDescription", resourceCulture);
			}
		}
		
		internal static string propDecimalSymbol {
			get {
				return ResourceManager.GetString("propDecimalSymbol", resourceCulture);
			}
		}
		
		internal static string propDecimalSymbolDescription {
			get {
				return ResourceManager.GetString("propDecimalSymbolDescription", resourceCulture);
			}
		}
		
		internal static string propDelimiter {
			get {
				return ResourceManager.GetString("propDelimiter", resourceCulture);
			}
		}
		
		internal static string propDelimiterDescription {
			get {
				return ResourceManager.GetString("propDelimiterDescription", resourceCulture);
			}
		}
		
		internal static string propDescription {
			get {
				return ResourceManager.GetString("propDescription", resourceCulture);
			}
		}
		
		internal static string propDescriptionDescription {
			get {
				return ResourceManager.GetString("propDescriptionDescription", resourceCulture);
			}
		}
		
		internal static string propFieldFont {
			get {
				return ResourceManager.GetString("propFieldFont", resourceCulture);
			}
		}
		
		internal static string propFieldFontDescription {
			get {
				return ResourceManager.GetString("propFieldFontDescription", resourceCulture);
			}
		}
		
		internal static string propFieldStyleDescription {
			get {
				return ResourceManager.GetString("propFieldStyleDescription", resourceCulture);
			}
		}
		
		internal static string propFileEncoding {
			get {
				return ResourceManager.GetString("propFileEncoding", resourceCulture);
			}
		}
		
		internal static string propFileEncodingDescription {
			get {
				return ResourceManager.GetString("propFileEncodingDescription", resourceCulture);
			}
		}
		
		internal static string propForeColor {
			get {
				return ResourceManager.GetString("propForeColor", resourceCulture);
			}
		}
		
		internal static string propForeColorDescription {
			get {
				return ResourceManager.GetString("propForeColorDescription", resourceCulture);
			}
		}
		
		internal static string propFormatString {
			get {
				return ResourceManager.GetString("propFormatString", resourceCulture);
			}
		}
		
		internal static string propFormatStringDescription {
			get {
				return ResourceManager.GetString("propFormatStringDescription", resourceCulture);
			}
		}
		
		internal static string propGrouping {
			get {
				return ResourceManager.GetString("propGrouping", resourceCulture);
			}
		}
		
		internal static string propGroupingDescription {
			get {
				return ResourceManager.GetString("propGroupingDescription", resourceCulture);
			}
		}
		
		internal static string propGroupingSymbol {
			get {
				return ResourceManager.GetString("propGroupingSymbol", resourceCulture);
			}
		}
		
		internal static string propGroupingSymbolDescription {
			get {
				return ResourceManager.GetString("propGroupingSymbolDescription", resourceCulture);
			}
		}
		
		internal static string propHeader {
			get {
				return ResourceManager.GetString("propHeader", resourceCulture);
			}
		}
		
		internal static string propHeaderDescription {
			get {
				return ResourceManager.GetString("propHeaderDescription", resourceCulture);
			}
		}
		
		internal static string propHeaderStyleDescription {
			get {
				return ResourceManager.GetString("propHeaderStyleDescription", resourceCulture);
			}
		}
		
		internal static string propHeaderValue {
			get {
				return ResourceManager.GetString("propHeaderValue", resourceCulture);
			}
		}
		
		internal static string propHeaderValueDescription {
			get {
				return ResourceManager.GetString("propHeaderValueDescription", resourceCulture);
			}
		}
		
		internal static string propMarker {
			get {
				return ResourceManager.GetString("propMarker", resourceCulture);
			}
		}
		
		internal static string propMarkerDescription {
			get {
				return ResourceManager.GetString("propMarkerDescription", resourceCulture);
			}
		}
		
		internal static string propQuoteCharacter {
			get {
				return ResourceManager.GetString("propQuoteCharacter", resourceCulture);
			}
		}
		
		internal static string propQuoteCharacterDescription {
			get {
				return ResourceManager.GetString("propQuoteCharacterDescription", resourceCulture);
			}
		}
		
		internal static string propQuoted {
			get {
				return ResourceManager.GetString("propQuoted", resourceCulture);
			}
		}
		
		internal static string propQuotedDescription {
			get {
				return ResourceManager.GetString("propQuotedDescription", resourceCulture);
			}
		}

		internal static string propSectionName {
			get {
				return ResourceManager.GetString("propSectionName", resourceCulture);
			}
		}
		
		internal static string propSectionNameDescription {
			get {
				return ResourceManager.GetString("propSectionNameDescription", resourceCulture);
			}
		}
		
		internal static string propStyle {
			get {
				return ResourceManager.GetString("propStyle", resourceCulture);
			}
		}
		
		internal static string propValueFieldID {
			get {
				return ResourceManager.GetString("propValueFieldID", resourceCulture);
			}
		}
		
		internal static string propValueFieldIDDescription {
			get {
				return ResourceManager.GetString("propValueFieldIDDescription", resourceCulture);
			}
		}
		
		internal static string propWidth {
			get {
				return ResourceManager.GetString("propWidth", resourceCulture);
			}
		}
		
		internal static string propWidthDescription {
			get {
				return ResourceManager.GetString("propWidthDescription", resourceCulture);
			}
		}
			
		internal static string propXmlStyle {
			get {
				return ResourceManager.GetString("propXmlStyle", resourceCulture);
			}
		}
		
		internal static string propXmlStyleDescription {
			get {
				return ResourceManager.GetString("propXmlStyleDescription", resourceCulture);
			}
		}
	}
}
