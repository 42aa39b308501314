/*
 * Holds one static IDtm instance and a fixed ProgID string, shared by every test through static
 * state.
 */
using Ralronex.Fdt100;

namespace MelmeNix.Tests.Mocks
{
    static class ParameterizableDtmTestMockHelper
    {
        internal const string TestMockProgId = "DTMTestMockProgID";
        static IDtm _dtm;

        internal static IDtm Dtm
        {
            get { return _dtm; }
            set { _dtm = value; }
        }
    }
}
