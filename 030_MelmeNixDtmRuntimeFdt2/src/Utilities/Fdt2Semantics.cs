using System;
using Fdt;

namespace MelmeNix.Runtime.Utilities.Fdt2
{
    /// <summary>
    /// Semantic infos the FDT 2 runtime looks for in the type information of DTMs.
    /// </summary>
    internal static class Fdt2Semantics
    {
        /// <summary>The image that shows the device type (its picture in the catalog).</summary>
        public static readonly SemanticInfo ConceptualImage = new SemanticInfo { ApplicationDomain = "FDT", SemanticId = "ConceptualImage" };

        /// <summary>True when both name the same application domain and semantic id (compared without case).</summary>
        public static bool Matching(SemanticInfo semanticInfo, SemanticInfo expected)
        {
            if (semanticInfo == null || expected == null)
            {
                return false;
            }

            return string.Equals(semanticInfo.ApplicationDomain, expected.ApplicationDomain, StringComparison.OrdinalIgnoreCase)
                && string.Equals(semanticInfo.SemanticId, expected.SemanticId, StringComparison.OrdinalIgnoreCase);
        }
    }
}
