/*
 * Declares a date version-info data item that inherits all behavior from
 * clsDataItemVersionInfoVersion and passes the update manager and name straight to its base
 * constructor.
 */
namespace SOLRIREL.UpdateManager.Classes.Data.DataItem {
	#region Using Directives
	#endregion

	public class clsDataItemVersionInfoDate : clsDataItemVersionInfoVersion {
		#region Constructors

		public clsDataItemVersionInfoDate(clsPWUpdateManager updatemanager, string name) : base(updatemanager, name) { }
		
		#endregion
	}
}
