/*
 * Exposes the FDT major version and this assembly's simple name.
 */
using System.Reflection;

namespace MelmeNix.DtmRuntime.Fdt3
{
	internal class InternalModuleInfo
	{
		internal const int MajorFdtVersion = 3;
		public static readonly string ModuleName = Assembly.GetExecutingAssembly().GetName().Name;
	}
}
