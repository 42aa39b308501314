using Ralronex.Fdt100;
using MelmeNix.Runtime;

namespace MelmeNix.Tests.Mocks
{
    /// <summary>
    /// Static class defining stuff for FDT 1.2x DTM Mocking.
    /// </summary>
    internal static class ParametrizableDtmTestMockHelper
    {
        /// <summary>
        /// The prog id of the DTM Mock.
        /// </summary>
        internal const string TestMockProgId = "DTMTestMockProgID";
      
        /// <summary>
        /// Gets or sets the DTM interface.
        /// </summary>
        /// <value>The DTM interface.</value>
        internal static IDtm Dtm { get; set; }
    }
}
