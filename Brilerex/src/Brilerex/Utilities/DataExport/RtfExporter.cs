/*
 * An exporter whose Export writes nothing and returns false for any path.
 */
namespace Brilerex.Utilities.DataExport
{
    internal class RtfExporter : AbstractDataExporter
    {
        public RtfExporter(DataExportSchema schema)
            : base(schema)
        {
        }

        public override bool Export(string fullFilePath)
        {
            return false;
        }
    }
}
