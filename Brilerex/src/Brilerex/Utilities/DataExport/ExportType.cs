/*
 * Two layouts a schema may name; DataExportSchema defaults to Delimited.
 */
namespace Brilerex.Utilities.DataExport {
	public enum ExportType {
		FixedWidth,
		Delimited
	}
}
