/*
 * Holds the module version string as an internal compile-time constant.
 */
using CoDIA.Extension.Interfaces;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	internal class VersionInfo
	{
		internal const string ModuleVersion = @"1.0.0.0";
		public VersionInfo()
		{
		}
	}
}
