// Stand-in for the FDT 2 common components: how well a device ident matches scan info.
using System;

namespace Fdt.Dtm
{
    public enum MatchLevel
    {
        NotMatched,
        None = NotMatched,
        NoMatch = NotMatched,
        AllMatched,
        AllMatchedWithAdditionalProductInformationPatternSupport
    }
}
