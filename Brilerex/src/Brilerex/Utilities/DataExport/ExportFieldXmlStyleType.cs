/*
 * Two choices, Attribute or Element, for a field's XML style.
 */
namespace Brilerex.Utilities.DataExport {
	using System;
	
	public enum ExportFieldXmlStyleType {
		Attribute,
		Element
	}
}
