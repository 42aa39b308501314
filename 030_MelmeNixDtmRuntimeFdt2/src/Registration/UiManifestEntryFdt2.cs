/*
 * Wraps one catalog dataset row and decodes its Base64 FdtXml column into a DtmUiManifest on first
 * access, then caches it.
 */
using System;
using Fdt.Deployment;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Persistence.Utilities;
using MelmeNix.Runtime.Utilities;
namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal sealed class UiManifestEntryFdt2 : IUiManifestEntryFdt2
    {
        private readonly DTMCatalogDataset.UiManifestRow _uiManifestEntry;
        private DtmUiManifest? _dtmUiManifest;

        internal UiManifestEntryFdt2(DTMCatalogDataset.UiManifestRow uiManifestEntry)
        {
            _uiManifestEntry = uiManifestEntry;
        }

        #region IUIManifest Member

        /// <summary>
        /// A bad Base64 string or payload fails here at property access, not in the constructor.
        /// After one success, later changes to the row are not seen.
        /// </summary>
        public DtmUiManifest DtmUiManifest => _dtmUiManifest ?? (_dtmUiManifest = new StandardSerializer(null).Deserialize<DtmUiManifest>(Convert.FromBase64String(_uiManifestEntry.FdtXml), null));

        #endregion IUIManifest Member
    }
}
