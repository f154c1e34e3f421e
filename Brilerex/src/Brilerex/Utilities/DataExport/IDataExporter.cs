/*
 * Exporter contract: give it a schema and a DataTable through SetDataSource, set options, then
 * call Export with a path.
 */
namespace Brilerex.Utilities.DataExport {
	using System.Data;
	
	public interface IDataExporter {
		DataExportSchema ExportSchema { get; set;}
		
		bool IncludeColumnHeaders { get; set;}
		
		bool IncludeSectionHeaders { get; set;}
		
		bool IncludeLineMarker { get; set;}
		
		bool IsExportAllowed { get;}
		
		void SetDataSource(DataTable table);

		bool Export(string fullFilePath);
	}
}
