/*
 * Declares the DTM info entry's fields for FDT 2 and FDT 3 info objects and two builder class
 * references, all unset until assigned.
 */
using Fdt.Dtm;

namespace MelmeNix.Runtime
{
	internal partial class DTMCatalogData
	{
		private sealed partial class DtmInfoEntryImpl
		{
			#region "Cached FDT 2/3 information (read from the catalog row on first use)"

			private DtmInfo m_DtmInfoFdt2;
			private DtmInfo m_DtmInfoFdt3;
			private DynamicClassReference m_DtmInfoBuilderRef;
			private DynamicClassReference m_DtmInfoBuilderRefV2;

			#endregion
		}
	}
}
