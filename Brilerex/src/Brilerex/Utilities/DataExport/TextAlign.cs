/*
 * Three horizontal alignments a value can take: Left, Right, Center.
 */
namespace Brilerex.Utilities.DataExport {
	public enum TextAlign {
		Left,
		Right,
		Center
	}
}
