/*
 * Supplies the event hook overrides of a partial wrapper around IDeviceCustomConfiguration; both
 * are empty, so no events of the wrapped object are forwarded.
 */
using Fdt.Dtm.AccessControl;

namespace Fdt.InteractionManagement.Interactors
{
	internal partial class DeviceCustomConfigurationInteractor : Interactor<IDeviceCustomConfiguration>, IDeviceCustomConfiguration
	{
		#region Event Handling

		protected override void AddEventHandlers()
		{
		}

		protected override void RemoveEventHandlers()
		{
		}

		#endregion
	}
}
