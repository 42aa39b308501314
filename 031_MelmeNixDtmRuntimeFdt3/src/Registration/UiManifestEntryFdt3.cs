/*
 * Wraps one UI manifest row from the catalog dataset and turns its stored FdtXml text into a
 * DtmWebUiManifest on first access. The text is Base64-decoded to bytes, deserialized, and the
 * result is cached for later reads.
 */
using System;
using Fdt.Deployment;
using MelmeNix.Runtime;
using static MelmeNix.Runtime.DTMCatalogDataset;
using MelmeNix.Runtime.Persistence.Utilities;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.Registration 
{
    sealed class UiManifestEntryFdt3 : IUiManifestEntryFdt3 
    {
        readonly UiManifestRow uiManifestRow;
        /// <summary>
        /// Null until the property is first read successfully.
        /// </summary>
        private DtmWebUiManifest dtmWebUiManifest;

        internal UiManifestEntryFdt3(UiManifestRow uiManifestRow) 
        {
            this.uiManifestRow = uiManifestRow;
        }

        public DtmWebUiManifest DtmWebUiManifest 
        {
            get 
            {
                // If decoding or deserialization throws, nothing is cached, and the next read
                // tries again.
                if (dtmWebUiManifest == null)
                {
                    var ser = new StandardSerializer(null);
                    // FdtXml must hold Base64 text; Convert.FromBase64String throws
                    // FormatException otherwise.
                    this.dtmWebUiManifest = ser.Deserialize<DtmWebUiManifest>(Convert.FromBase64String(this.uiManifestRow.FdtXml));
                }
                return this.dtmWebUiManifest;
            }
        }
    }
}
