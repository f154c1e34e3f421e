namespace Brilerex.Utilities.DataExport
{
    /// <summary>
    /// Provides creation of data exporters.
    /// </summary>
    public sealed class DataExporterFactory
    {
        /// <summary>
        /// Creates the exporter.
        /// </summary>
        /// <param name="type">The export type.</param>
        /// <param name="schema">The data schema.</param>
        public static IDataExporter CreateExporter(ExportType type, DataExportSchema schema)
        {
            IDataExporter result = null;
            switch (type)
            {
                // Both text types share one exporter class; the type given here decides the
                // padding and the delimiters.
                case ExportType.FixedWidth:
                    result = new TextExporter(schema, ExportType.FixedWidth);
                    break;
                case ExportType.Delimited:
                    result = new TextExporter(schema, ExportType.Delimited);
                    break;
                // Unsupported export types return null, so callers must check the result.
                default:
                    break;
            }
            return result;
        }
    }
}
