/*
 * Adds to every export descriptor an untyped UserData slot, hidden from property grids.
 */
namespace Brilerex.Utilities.DataExport {
	using System.ComponentModel;
	
	public partial class BaseDataExportDescriptor {
		private object userdata;
		
		public BaseDataExportDescriptor() {
		}
		
		[Browsable(false)]
		public object UserData {
			get {
				return userdata;
			}
			set {
				userdata = value;
			}
		}
	}
}
